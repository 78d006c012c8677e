// Stand-in for the extended find and replace COM component of CodeSMART 2008 for VS 2003 (RenviMex.CExtFindClass),
// which can't be had; ComStandIns (stubs/ole32) creates it for `New RenviMex.CExtFind` in 052's ExtendedFind. It is
// CodeSMART 10's component (CExtFind.cs) under the 2K3 interface: the same panes, find dialog, searches and result
// pane commands; the 2K3 component is handed no marker engines, so its matches are listed, not marked. SearchLocally
// is CExtFind's SearchUnattended in the active document. Only the members 052 calls; IsVisible and RestorePositions
// throw NotImplementedException.
using System;
using System.Runtime.InteropServices;
using EnvDTE;
using GridEX20;
using RenviMex;

namespace ExtFindStandIn
{
    [Guid("964DC2BB-A29A-43BD-B4C4-0ED2CBB3942D"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CExtFind2K3 : _CExtFind, __CExtFind_Event
    {
        private readonly CExtFind find = new CExtFind();

        public event __CExtFind_FindMenuPopupAskedEventHandler FindMenuPopupAsked;

        public CExtFind2K3()
        {
            find.FindMenuPopupAsked += (ref jgexHitTestConstants iHitTest, ref short ActivePane, ref bool Docked, ref bool GroupByBoxVisible, ref int RowCount, ref bool IsRowSelected, ref bool CanRefresh, ref string HitExtraInfo) =>
                FindMenuPopupAsked?.Invoke(ref iHitTest, ref ActivePane, ref Docked, ref GroupByBoxVisible, ref RowCount, ref IsRowSelected, ref CanRefresh, ref HitExtraInfo);
        }

        public void Init(ref DTE DTEObject, ref AddIn AddInObject, ref SolvaRen.CAppSettings AppSettingsObject_HKCU, ref SolvaRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Workspace csWorkspace, ref bool EmptyGrid)
        {
            find.Open((EnvDTE80.DTE2)DTEObject, AddInObject, d => { }, (d, l, c, el, ec) => { }, d => { }, (d, l, c, el, ec) => { });
        }

        public void ExecuteCommand(ref int CommandID, ref short PaneNo) => find.ExecuteCommand(ref CommandID, ref PaneNo);
        public void ColorResultPaneIsChanged(ref short PaneNo) => find.ColorResultPaneIsChanged(ref PaneNo);
        public void ShowFindDialog(ref short PaneNo) => find.ShowFindDialog(ref PaneNo);

        public void SearchLocally(ref short PaneNo)
        {
            bool entireSolution = false;
            find.SearchUnattended(ref PaneNo, ref entireSolution);
        }

        public void Shutdown() => find.Shutdown();
        public void ShowResults(ref short WhichOne) => find.ShowResults(ref WhichOne);
        public Window WindowObject(ref short PaneNo) => find.WindowObject(ref PaneNo);
        public void RestorePositions() => throw new NotImplementedException();
        public bool IsVisible(ref short WhichOne) => throw new NotImplementedException();
    }
}
