// Part of the find references stand-in (see Browser.cs): CodeSMART 2008's (VS 2003) cross references browser
// (GarveRix.CBrowserClass), which can't be had; ComStandIns (stubs/ole32) creates it for 061's `New GarveRix.CBrowser`.
// It is CodeSMART 10's CBrowser with that edition's Init (its DTE and settings; no marker engine) and event.
using System.Runtime.InteropServices;
using EnvDTE;
using GridEX20;

namespace FindRefsStandIn
{
    [Guid("AFEEF1E0-3A58-4F1B-83C2-47EC6DB0D9DA"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CBrowser2K3 : CBrowser, GarveRix._CBrowser, GarveRix.__CBrowser_Event
    {
        event GarveRix.__CBrowser_FindMenuPopupAskedEventHandler GarveRix.__CBrowser_Event.FindMenuPopupAsked { add { popupAsked += value; } remove { popupAsked -= value; } }

        private GarveRix.__CBrowser_FindMenuPopupAskedEventHandler popupAsked;

        CodeElement GarveRix._CBrowser.get_LastCodeElement() { return LastCodeElement; }
        void GarveRix._CBrowser.set_LastCodeElement(ref CodeElement p0) { LastCodeElement = p0; }

        public void Init(ref DTE DTEObject, ref AddIn AddInObject, ref SolvaRen.CAppSettings AppSettingsObject_HKCU, ref SolvaRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Workspace WorkspaceObject, ref bool EmptyGrid)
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
