// Part of the find references stand-in (see Browser.cs): CodeSMART 2008's (VS 2003) review strings component
// (GarveRix.CRevStrClass), which can't be had; ComStandIns (stubs/ole32) creates it for 061's `New GarveRix.CRevStr`.
// It is CodeSMART 10's CRevStr (ReviewStrings.cs) with that edition's Init (its DTE and settings; no marker engine,
// so no marks) and event.
using System.Runtime.InteropServices;
using EnvDTE;
using GridEX20;

namespace FindRefsStandIn
{
    [Guid("F95B5706-44BF-4642-AB97-F3678F224F62"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CRevStr2K3 : CRevStr, GarveRix._CRevStr, GarveRix.__CRevStr_Event
    {
        event GarveRix.__CRevStr_FindMenuPopupAskedEventHandler GarveRix.__CRevStr_Event.FindMenuPopupAsked { add { popupAsked += value; } remove { popupAsked -= value; } }

        private GarveRix.__CRevStr_FindMenuPopupAskedEventHandler popupAsked;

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
