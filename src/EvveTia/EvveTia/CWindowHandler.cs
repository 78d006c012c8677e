namespace EvveTia
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface that callers declare and create (New CWindowHandler): the default
    /// interface _CWindowHandler joined with the events of __CWindowHandler.
    /// </summary>
    [ComImport, Guid("1444BA22-10B6-411F-8DC8-A5540551400C"), CoClass(typeof(CWindowHandlerClass))]
    public interface CWindowHandler : _CWindowHandler, __CWindowHandler_Event
    {
    }

    /// <summary>
    /// The managed events of the source interface __CWindowHandler; the runtime hands each
    /// subscription to __CWindowHandler_EventProvider. Mono has no event providers: it calls the
    /// component's own implementation of this interface, found by the Guid.
    /// </summary>
    [ComEventInterface(typeof(__CWindowHandler), typeof(__CWindowHandler_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("E0A181C7-B8B5-4706-BDF3-0B2CF61B4DA3")]
    public interface __CWindowHandler_Event
    {
        event __CWindowHandler_WindowActivatedEventHandler WindowActivated;
        event __CWindowHandler_WindowClosingEventHandler WindowClosing;
    }

    public partial class CWindowHandlerClass
    {
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CWindowHandler_WindowActivatedEventHandler WindowActivated;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CWindowHandler_WindowClosingEventHandler WindowClosing;
    }

    internal sealed partial class __CWindowHandler_EventProvider
    {
        event __CWindowHandler_WindowActivatedEventHandler __CWindowHandler_Event.WindowActivated { add { add_WindowActivated(value); } remove { remove_WindowActivated(value); } }
        event __CWindowHandler_WindowClosingEventHandler __CWindowHandler_Event.WindowClosing { add { add_WindowClosing(value); } remove { remove_WindowClosing(value); } }

        /// <summary>
        /// The Finalize that Dispose runs: unadvises every sink still connected and lets the
        /// connection point go, as removing the last handler does. It may run on the finalizer
        /// thread, where an exception would end the process, so a failing Unadvise is dropped.
        /// </summary>
        ~__CWindowHandler_EventProvider()
        {
            lock (this)
            {
                if (m_ConnectionPoint == null)
                    return;
                try
                {
                    foreach (__CWindowHandler_SinkHelper sink in m_aEventSinkHelpers)
                        m_ConnectionPoint.Unadvise(sink.m_dwCookie);
                    Marshal.ReleaseComObject(m_ConnectionPoint);
                }
                catch (System.Exception)
                {
                }
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
        }
    }
}
