// Stand-in for the extended find and replace COM component of CodeSMART 2008 for VS 2005/2008 (ObteVio.CExtFindClass),
// which can't be had; ComStandIns (stubs/ole32) creates it for `new CExtFindClass()` in 077's ExtendedFind. It is
// CodeSMART 10's component (CExtFind.cs) under the 2K5 interface: the same panes, find dialog, searches and result
// pane commands, marked through the 2K5 marker engines; SearchLocally is CExtFind's SearchUnattended in the active
// document. Only the members 077 calls; IsVisible and RestorePositions throw NotImplementedException.
using System;
using System.Runtime.InteropServices;
using EnvDTE;
using GridEX20;
using ObteVio;
using SyvoRix.CodeSMART2008_2K5.MarkerServer;

namespace ExtFindStandIn
{
    [Guid("EE6160D7-B70E-4059-A312-3A99DCEC07B7"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CExtFind2K5 : _CExtFind, __CExtFind_Event
    {
        private readonly CExtFind find = new CExtFind();

        public event __CExtFind_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        public event __CExtFind_SelectInCodeEventHandler SelectInCode;
        public event __CExtFind_OperationCompletedEventHandler OperationCompleted;

        public CExtFind2K5()
        {
            find.FindMenuPopupAsked += (ref jgexHitTestConstants iHitTest, ref short ActivePane, ref bool Docked, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, ref bool CanRefresh, ref string HitExtraInfo) =>
                FindMenuPopupAsked?.Invoke(ref iHitTest, ref ActivePane, ref Docked, ref GroupByBoxVisible, ref RowCount, ref IsRowSelected, ref CanRefresh, ref HitExtraInfo);
            find.SelectInCode += (ref int Line) => SelectInCode?.Invoke(ref Line);
            find.OperationCompleted += () => OperationCompleted?.Invoke();
        }

        public void Init(ref DTE DTEObject, ref AddIn AddInObject, ref CyvaTor.CAppSettings AppSettingsObject_HKCU, ref CyvaTor.CAppSettings AppSettingsObject_HKLM, ref DAO.Workspace csWorkspace, ref bool EmptyGrid, ref Engine markerServerOne, ref Engine markerServerTwo)
        {
            Engine one = markerServerOne, two = markerServerTwo;
            find.Open((EnvDTE80.DTE2)DTEObject, AddInObject, d => one.ClearMarkers(d), (d, l, c, el, ec) => one.Mark(d, l, c, el, ec), d => two.ClearMarkers(d), (d, l, c, el, ec) => two.Mark(d, l, c, el, ec));
        }

        public void ExecuteCommand(ref int CommandID, ref short PaneNo) => find.ExecuteCommand(ref CommandID, ref PaneNo);
        public void ColorResultPaneIsChanged(ref short PaneNo) => find.ColorResultPaneIsChanged(ref PaneNo);
        public void ResetHighlightSettings(ref bool bMarkersExtFind, ref short iPane) => find.ResetHighlightSettings(ref bMarkersExtFind, ref iPane);
        public void ShowFindDialog(ref short PaneNo) => find.ShowFindDialog(ref PaneNo);

        public void SearchLocally(ref short PaneNo)
        {
            bool entireSolution = false;
            find.SearchUnattended(ref PaneNo, ref entireSolution);
        }

        public void Shutdown() => find.Shutdown();
        public void ShowResults(ref short WhichOne) => find.ShowResults(ref WhichOne);
        public Window WindowObject(ref short PaneNo) => find.WindowObject(ref PaneNo);
        public void ClearMarkers(ref TextDocument tdX) => find.ClearMarkers(ref tdX);
        public void MarkAllInTextDocument(ref TextDocument tdX) => find.MarkAllInTextDocument(ref tdX);
        public void MarkAllInActiveTextDocument() => find.MarkAllInActiveTextDocument();
        public void RestorePositions() => throw new NotImplementedException();
        public bool IsVisible(ref short WhichOne) => throw new NotImplementedException();
    }
}
