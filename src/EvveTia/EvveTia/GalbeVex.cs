/*
 * Declares the COM interop surface for a window-event component in the Visual Studio automation
 * model (EnvDTE). It consists of a dual interface that initializes and shuts down the component, a
 * dispatch-only source interface with four window events, matching delegates, and a coclass bound
 * to both. Calls made on the coclass are routed by the runtime to the COM object. Events flow the
 * other way: the COM object calls __CWindowHandler members on the sink helper, which forwards each
 * call to the delegate stored for that event.
 */
namespace EvveTia
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices.ComTypes;
    using EnvDTE;
    using EnvDTE80;

    /// <summary>
    /// The GUID fixes the interface identity the COM object answers to. Its DispIds are the same
    /// ones used on CWindowHandlerClass, so calls through either reach the same members.
    /// </summary>
    [ComImport, Guid("1444BA22-10B6-411F-8DC8-A5540551400C")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CWindowHandler
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60040000)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60040001)]
        void Shutdown();
    }

    /// <summary>
    /// This is a dispatch-only event interface: the COM object raises its events by calling these
    /// members through IDispatch with DispIds 1 to 4.
    /// </summary>
    [ComImport, Guid("A50865C9-6D2B-434D-9841-23F67E895FD8")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface __CWindowHandler
    {
        /// <summary>
        /// PreserveSig keeps the void signature exactly as declared instead of treating the member
        /// as returning a translated HRESULT.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void WindowActivated([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Window GotFocus, [In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Window LostFocus);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void WindowClosing([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Window Window);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        void WindowCreated([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Window Window);
        /// <summary>
        /// Geometry arrives as four ints in the order Top, Left, Width, Height, and the matching
        /// delegate keeps that same order.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        void WindowMoved([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Window Window, [In] int Top, [In] int Left, [In] int Width, [In] int Height);
    }
    /// <summary>
    /// Each delegate mirrors the parameters of one event method. ComVisible(false) keeps these
    /// delegates out of the COM-exposed type information.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CWindowHandler_WindowActivatedEventHandler([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Window GotFocus, [In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Window LostFocus);
    [ComVisible(false)]
    public delegate void __CWindowHandler_WindowClosingEventHandler([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Window Window);
    [ComVisible(false)]
    public delegate void __CWindowHandler_WindowCreatedEventHandler([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Window Window);
    [ComVisible(false)]
    public delegate void __CWindowHandler_WindowMovedEventHandler([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Window Window, [In] int Top, [In] int Left, [In] int Width, [In] int Height);

    [ComImport, ComSourceInterfaces("EvveTia.__CWindowHandler\0\0")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None), Guid("6B3BC71F-516A-46A3-A071-91F8878E1B06")]
    public partial class CWindowHandlerClass : _CWindowHandler, CWindowHandler, __CWindowHandler_Event
    {
        /// <summary>
        /// extern together with InternalCall means there is no managed body; the runtime dispatches
        /// the call to the underlying COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60040000)]
        public extern virtual void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60040001)]
        public extern virtual void Shutdown();
    }

    /// <summary>
    /// Receives the event callbacks raised by the COM object. Each method invokes its delegate only
    /// when one is set, so an event with no handler attached is ignored.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __CWindowHandler_SinkHelper : __CWindowHandler
    {
        internal __CWindowHandler_SinkHelper()
        {
            // The cookie starts at zero and all four delegate slots start empty, so a new helper
            // forwards nothing until handlers are stored in its public fields.
            m_dwCookie = 0;
            m_WindowActivatedDelegate = null;
            m_WindowClosingDelegate = null;
            m_WindowCreatedDelegate = null;
            m_WindowMovedDelegate = null;
        }

        public int m_dwCookie;
        public __CWindowHandler_WindowActivatedEventHandler m_WindowActivatedDelegate;
        public __CWindowHandler_WindowClosingEventHandler m_WindowClosingDelegate;
        public __CWindowHandler_WindowCreatedEventHandler m_WindowCreatedDelegate;
        public __CWindowHandler_WindowMovedEventHandler m_WindowMovedDelegate;

        public void WindowActivated(EnvDTE.Window GotFocus, EnvDTE.Window LostFocus)
        {
            if (m_WindowActivatedDelegate != null) m_WindowActivatedDelegate(GotFocus, LostFocus);
        }
        public void WindowClosing(EnvDTE.Window Window)
        {
            if (m_WindowClosingDelegate != null) m_WindowClosingDelegate(Window);
        }
        public void WindowCreated(EnvDTE.Window Window)
        {
            if (m_WindowCreatedDelegate != null) m_WindowCreatedDelegate(Window);
        }
        public void WindowMoved(EnvDTE.Window Window, int Top, int Left, int Width, int Height)
        {
            // Forwards the window and its four geometry values unchanged.
            if (m_WindowMovedDelegate != null) m_WindowMovedDelegate(Window, Top, Left, Width, Height);
        }
    }
}
