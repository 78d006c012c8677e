// Part of the find references stand-in (see Browser.cs): CodeSMART 2008's (VS 2003) bookmarks browser
// (DalroTo.CBrowserClass), which can't be had; ComStandIns (stubs/ole32) creates it for 061's `New DalroTo.CBrowser`.
// It is CodeSMART 10's bookmarks browser (Bookmarks.cs) with that edition's Init (its DTE and settings; no marker
// engine) and event.
using System.Runtime.InteropServices;
using EnvDTE;
using GridEX20;

namespace FindRefsStandIn
{
    [Guid("977BD5FB-2BB2-4A9A-A5AB-651C605B6980"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CBookmarksBrowser2K3 : CBookmarksBrowser, DalroTo._CBrowser, DalroTo.__CBrowser_Event
    {
        event DalroTo.__CBrowser_FindMenuPopupAskedEventHandler DalroTo.__CBrowser_Event.FindMenuPopupAsked { add { popupAsked += value; } remove { popupAsked -= value; } }

        private DalroTo.__CBrowser_FindMenuPopupAskedEventHandler popupAsked;

        public void Init(ref DTE DTEObject, ref AddIn AddInObject, ref SolvaRen.CAppSettings AppSettingsObject_HKCU, ref SolvaRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Workspace csWorkspace, ref bool EmptyGrid)
        {
            Init((EnvDTE80.DTE2)DTEObject, AddInObject, (d, l1, c1, l2, c2) => { }, d => { });
        }

        protected override void RaisePopupAsked(jgexHitTestConstants hitTest, bool groupByBoxVisible, int rowCount, bool isRowSelected, bool canRefresh, string info)
        {
            bool docked = true;
            popupAsked?.Invoke(ref hitTest, ref docked, ref groupByBoxVisible, ref rowCount, ref isRowSelected, ref canRefresh, ref info);
        }
    }
}
