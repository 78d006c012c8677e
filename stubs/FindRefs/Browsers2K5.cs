// Part of the find references stand-in (see Browser.cs): CodeSMART 2008's (VS 2005) cross references browser
// (BrisaRa.CBrowserClass) and bookmarks browser (ObvaVo.CBrowserClass), which can't be had; ComStandIns (stubs/ole32)
// creates them for 083's `New BrisaRa.CBrowser` and `New ObvaVo.CBrowser`. They are CodeSMART 10's two (CBrowser,
// CBookmarksBrowser) with that edition's Init (its DTE, settings and marker engine) and events.
using System.Runtime.InteropServices;
using EnvDTE;
using GridEX20;
using Engine2K5 = SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine;

namespace FindRefsStandIn
{
    [Guid("998ABBD8-B0AF-4225-8C98-B6C2D1908475"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CBrowser2K5 : CBrowser, BrisaRa._CBrowser, BrisaRa.__CBrowser_Event
    {
        event BrisaRa.__CBrowser_FindMenuPopupAskedEventHandler BrisaRa.__CBrowser_Event.FindMenuPopupAsked { add { popupAsked += value; } remove { popupAsked -= value; } }
        event BrisaRa.__CBrowser_SelectInCodeEventHandler BrisaRa.__CBrowser_Event.SelectInCode { add { selectInCode += value; } remove { selectInCode -= value; } }

        private BrisaRa.__CBrowser_FindMenuPopupAskedEventHandler popupAsked;
        private BrisaRa.__CBrowser_SelectInCodeEventHandler selectInCode;

        /// <summary>
        /// Only the DTE, the add-in and the marker engine's Mark and ClearMarkers are used here;
        /// both settings objects, the workspace and EmptyGrid are ignored.
        /// </summary>
        public void Init(ref DTE DTEObject, ref AddIn AddInObject, ref CyvaTor.CAppSettings AppSettingsObject_HKCU, ref CyvaTor.CAppSettings AppSettingsObject_HKLM, ref DAO.Workspace WorkspaceObject, ref bool EmptyGrid, ref Engine2K5 markerServerFindRefs)
        {
            Init((EnvDTE80.DTE2)DTEObject, AddInObject, markerServerFindRefs.Mark, markerServerFindRefs.ClearMarkers);
        }

        protected override void RaiseSelectInCode(int line)
        {
            selectInCode?.Invoke(line);
        }

        protected override void RaisePopupAsked(jgexHitTestConstants hitTest, bool groupByBoxVisible, int rowCount, bool isRowSelected, bool canRefresh, string info)
        {
            // docked is always passed as true, whatever the window's state, and anything a handler
            // writes back through the ref arguments is dropped.
            bool docked = true;
            popupAsked?.Invoke(ref hitTest, ref docked, ref groupByBoxVisible, ref rowCount, ref isRowSelected, ref canRefresh, ref info);
        }
    }

    [Guid("4E6784F4-EB14-4B47-AF7E-91ED4110FCD5"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CBookmarksBrowser2K5 : CBookmarksBrowser, ObvaVo._CBrowser, ObvaVo.__CBrowser_Event
    {
        event ObvaVo.__CBrowser_FindMenuPopupAskedEventHandler ObvaVo.__CBrowser_Event.FindMenuPopupAsked { add { popupAsked += value; } remove { popupAsked -= value; } }
        event ObvaVo.__CBrowser_SelectInCodeEventHandler ObvaVo.__CBrowser_Event.SelectInCode { add { selectInCode += value; } remove { selectInCode -= value; } }

        private ObvaVo.__CBrowser_FindMenuPopupAskedEventHandler popupAsked;
        private ObvaVo.__CBrowser_SelectInCodeEventHandler selectInCode;

        public void Init(ref DTE DTEObject, ref AddIn AddInObject, ref CyvaTor.CAppSettings AppSettingsObject_HKCU, ref CyvaTor.CAppSettings AppSettingsObject_HKLM, ref DAO.Workspace csWorkspace, ref bool EmptyGrid, ref Engine2K5 markerServer)
        {
            Init((EnvDTE80.DTE2)DTEObject, AddInObject, markerServer.Mark, markerServer.ClearMarkers);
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
