namespace EvmeTia
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface of the property tips window (New CPropertyTips): the default interface
    /// _CPropertyTips joined with the events of __CPropertyTips.
    /// </summary>
    [ComImport, Guid("082832B0-1310-49C4-A546-2184D88E5B3A"), CoClass(typeof(CPropertyTipsClass))]
    public interface CPropertyTips : _CPropertyTips, __CPropertyTips_Event
    {
    }

    /// <summary>
    /// The managed events of the source interface __CPropertyTips; the runtime hands each
    /// subscription to __CPropertyTips_EventProvider. Mono has no event providers: it calls the
    /// component's own implementation of this interface, found by the Guid.
    /// </summary>
    [ComEventInterface(typeof(__CPropertyTips), typeof(__CPropertyTips_EventProvider)), TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("A2F28A58-CFD7-47B4-941A-B9877222E1EA")]
    public interface __CPropertyTips_Event
    {
        event __CPropertyTips_OnTimerEventHandler OnTimer;
        event __CPropertyTips_CloseOnTimerEventHandler CloseOnTimer;
    }

    public partial class CPropertyTipsClass
    {
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CPropertyTips_OnTimerEventHandler OnTimer;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CPropertyTips_CloseOnTimerEventHandler CloseOnTimer;
    }

    internal sealed partial class __CPropertyTips_EventProvider
    {
        event __CPropertyTips_OnTimerEventHandler __CPropertyTips_Event.OnTimer { add { add_OnTimer(value); } remove { remove_OnTimer(value); } }
        event __CPropertyTips_CloseOnTimerEventHandler __CPropertyTips_Event.CloseOnTimer { add { add_CloseOnTimer(value); } remove { remove_CloseOnTimer(value); } }

        /// <summary>
        /// The clean-up that Dispose runs: every sink still advised is unadvised and the
        /// connection point is released.
        /// </summary>
        private new void Finalize()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                {
                    return;
                }
                foreach (__CPropertyTips_SinkHelper sink in m_aEventSinkHelpers)
                {
                    m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                }
                Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
