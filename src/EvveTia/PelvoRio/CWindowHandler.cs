namespace PelvoRio
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The coclass interface that callers declare and create (New CWindowHandler): the default
    /// interface _CWindowHandler joined with the events of __CWindowHandler.
    /// </summary>
    [ComImport, Guid("2E2D6E6F-9B44-4D90-8EC7-D4C6839EF068"), CoClass(typeof(CWindowHandlerClass))]
    public interface CWindowHandler : _CWindowHandler, __CWindowHandler_Event
    {
    }

    /// <summary>
    /// The managed events of the source interface __CWindowHandler; the runtime hands each
    /// subscription to __CWindowHandler_EventProvider. Mono has no event providers: it calls the
    /// component's own implementation of this interface, found by the Guid.
    /// </summary>
    [ComEventInterface(typeof(__CWindowHandler), typeof(__CWindowHandler_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("20F41405-44BE-4EE6-8FB0-B4D998709A68")]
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
    }
}
