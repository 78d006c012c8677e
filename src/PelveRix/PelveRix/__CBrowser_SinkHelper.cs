/*
 * Implements the __CBrowser interface by passing each call on to a public delegate field, so
 * managed code receives those calls by assigning handlers to the fields. When a field is null the
 * call does nothing, and every ref argument goes back to the caller unchanged.
 */
using System.Runtime.InteropServices;

namespace PelveRix
{
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __CBrowser_SinkHelper : PelveRix.__CBrowser
    {
        internal __CBrowser_SinkHelper()
        {
            // m_dwCookie starts at zero, and nothing in this class reads or changes it afterwards.
            this.m_dwCookie = 0;
            this.m_FindMenuPopupAskedDelegate = null;
            this.m_SelectInCodeDelegate = null;
        }

        #region Event Listeners
        public PelveRix.__CBrowser_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;

        public void FindMenuPopupAsked(ref GridEX20.jgexHitTestConstants hitTestCode, ref bool displayRefresh, ref bool displayClear, ref int displayExpandAndCollapse, ref bool displayPreviousAndNext, ref bool displayChangeView, ref string extraMenuItems)
        {
            // A handler can overwrite any ref argument, for example setting displayClear to false,
            // and the caller sees the new value after the call returns.
            if (this.m_FindMenuPopupAskedDelegate != null)
            {
                this.m_FindMenuPopupAskedDelegate(ref hitTestCode, ref displayRefresh, ref displayClear, ref displayExpandAndCollapse, ref displayPreviousAndNext, ref displayChangeView, ref extraMenuItems);
            }
        }
        public PelveRix.__CBrowser_SelectInCodeEventHandler m_SelectInCodeDelegate;

        public void SelectInCode(int FindID)
        {
            if (this.m_SelectInCodeDelegate != null)
            {
                this.m_SelectInCodeDelegate(FindID);
            }
        }
        #endregion

        public int m_dwCookie;
    }
}
