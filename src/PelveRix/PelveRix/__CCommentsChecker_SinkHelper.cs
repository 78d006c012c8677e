/*
 * Implements the __CCommentsChecker interface with the same two calls as the other popup and
 * select sinks, each passed on to its own public delegate field. Assigning a handler to a field is
 * what makes the matching call do anything, and clearing it back to null turns that call into a
 * no-op again.
 */
using System.Runtime.InteropServices;

namespace PelveRix
{
    /// <summary>
    /// ClassInterfaceType.None gives COM no generated class interface, so only the implemented
    /// interface is exposed, and FHidden hides the type in type-library browsers.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __CCommentsChecker_SinkHelper : PelveRix.__CCommentsChecker
    {
        internal __CCommentsChecker_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_FindMenuPopupAskedDelegate = null;
            this.m_SelectInCodeDelegate = null;
        }

        #region Event Listeners
        public PelveRix.__CCommentsChecker_FindMenuPopupAskedEventHandler m_FindMenuPopupAskedDelegate;

        public void FindMenuPopupAsked(ref GridEX20.jgexHitTestConstants hitTestCode, ref bool displayRefresh, ref bool displayClear, ref int displayExpandAndCollapse, ref bool displayPreviousAndNext, ref bool displayChangeView, ref string extraMenuItems)
        {
            if (this.m_FindMenuPopupAskedDelegate != null)
            {
                // If this field holds several combined handlers, they run in order on the same ref
                // variables, so each handler sees the changes made by the one before it.
                this.m_FindMenuPopupAskedDelegate(ref hitTestCode, ref displayRefresh, ref displayClear, ref displayExpandAndCollapse, ref displayPreviousAndNext, ref displayChangeView, ref extraMenuItems);
            }
        }
        public PelveRix.__CCommentsChecker_SelectInCodeEventHandler m_SelectInCodeDelegate;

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
