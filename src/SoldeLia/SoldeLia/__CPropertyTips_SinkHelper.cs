/*
 * Receives the component's event calls through __CPropertyTips and passes each one to its stored
 * delegate. The delegates and the cookie are public fields that are set from outside.
 */
namespace SoldeLia
{
    using System.Runtime.InteropServices;

    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __CPropertyTips_SinkHelper : __CPropertyTips
    {
        public __CPropertyTips_OnTimerEventHandler m_OnTimerDelegate;
        public __CPropertyTips_CloseOnTimerEventHandler m_CloseOnTimerDelegate;
        /// <summary>
        /// The cookie starts at zero, and no code here changes it.
        /// </summary>
        public int m_dwCookie;

        public void CloseOnTimer()
        {
            // With no delegate assigned, the event is ignored instead of throwing.
            if ((this.m_CloseOnTimerDelegate != null))
            { this.m_CloseOnTimerDelegate(); }
        }

        internal __CPropertyTips_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnTimerDelegate = null;
            this.m_CloseOnTimerDelegate = null;
        }

        /// <summary>
        /// Works the same way as CloseOnTimer, using its own delegate.
        /// </summary>
        public void OnTimer()
        {
            if ((this.m_OnTimerDelegate != null))
            { this.m_OnTimerDelegate(); }
        }
    }
}
