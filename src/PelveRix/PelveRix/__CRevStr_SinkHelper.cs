/*
 * Implements the __CRevStr interface by passing FindMenuPopupAsked and SelectInCode on to public
 * delegate fields that callers assign. An unset field makes its call a no-op, so the handlers
 * decide everything about the popup flags and the selected find.
 */
using System.Runtime.InteropServices;

namespace PelveRix
{
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __CRevStr_SinkHelper : PelveRix.__CRevStr
    {
        internal __CRevStr_SinkHelper()
        {
            // The cookie and both handler fields start empty, so no call reaches managed code
            // until a handler is assigned.
            this.m_dwCookie = 0;
            this.m_FindMenuPopupAskedDelegate = null;
            this.m_SelectInCodeDelegate = null;
        }

        #region Event Listeners
        public PelveRix.__CRevStr_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;

        public void FindMenuPopupAsked(ref GridEX20.jgexHitTestConstants hitTestCode, ref bool displayRefresh, ref bool displayClear, ref int displayExpandAndCollapse, ref bool displayPreviousAndNext, ref bool displayChangeView, ref string extraMenuItems)
        {
            if (this.m_FindMenuPopupAskedDelegate != null)
            {
                this.m_FindMenuPopupAskedDelegate(ref hitTestCode, ref displayRefresh, ref displayClear, ref displayExpandAndCollapse, ref displayPreviousAndNext, ref displayChangeView, ref extraMenuItems);
            }
        }
        public PelveRix.__CRevStr_SelectInCodeEventHandler m_SelectInCodeDelegate;

        public void SelectInCode(int FindID)
        {
            if (this.m_SelectInCodeDelegate != null)
            {
                // FindID is passed by value, so unlike the popup call no value flows back to the
                // caller.
                this.m_SelectInCodeDelegate(FindID);
            }
        }
        #endregion

        public int m_dwCookie;
    }
}
