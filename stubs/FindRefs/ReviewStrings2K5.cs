// Part of the find references stand-in (see Browser.cs): CodeSMART 2008's (VS 2005) review strings component
// (BrisaRa.CRevStrClass), which can't be had; ComStandIns (stubs/ole32) creates it for 083's `New BrisaRa.CRevStr`.
// It is CodeSMART 10's CRevStr (ReviewStrings.cs) with that edition's Init (its DTE, settings and marker engine) and
// events.
using System.Runtime.InteropServices;
using EnvDTE;
using GridEX20;
using Engine2K5 = SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine;

namespace FindRefsStandIn
{
    [Guid("6657CD09-1C5F-40FF-81D2-157422FC6D3D"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CRevStr2K5 : CRevStr, BrisaRa._CRevStr, BrisaRa.__CRevStr_Event
    {
        event BrisaRa.__CRevStr_FindMenuPopupAskedEventHandler BrisaRa.__CRevStr_Event.FindMenuPopupAsked { add { popupAsked += value; } remove { popupAsked -= value; } }
        event BrisaRa.__CRevStr_SelectInCodeEventHandler BrisaRa.__CRevStr_Event.SelectInCode { add { selectInCode += value; } remove { selectInCode -= value; } }

        private BrisaRa.__CRevStr_FindMenuPopupAskedEventHandler popupAsked;
        private BrisaRa.__CRevStr_SelectInCodeEventHandler selectInCode;

        public void Init(ref DTE DTEObject, ref AddIn AddInObject, ref CyvaTor.CAppSettings AppSettingsObject_HKCU, ref CyvaTor.CAppSettings AppSettingsObject_HKLM, ref DAO.Workspace WorkspaceObject, ref bool EmptyGrid, ref Engine2K5 markerServerReviewStr)
        {
            Init((EnvDTE80.DTE2)DTEObject, AddInObject, markerServerReviewStr.Mark, markerServerReviewStr.ClearMarkers);
        }

        protected override void RaiseSelectInCode(int line)
        {
            selectInCode?.Invoke(line);
        }

        protected override void RaisePopupAsked(jgexHitTestConstants hitTest, bool groupByBoxVisible, int rowCount, bool isRowSelected, bool canRefresh, string info)
        {
            bool docked = true;
            popupAsked?.Invoke(ref hitTest, ref docked, ref groupByBoxVisible, ref rowCount, ref isRowSelected, ref canRefresh, ref info);
        }
    }
}
