/*
 * Lets managed code drive a COM window-handler object bound to an EnvDTE DTE automation object and
 * receive that object's window events. CWindowHandlerClass is the creatable COM class whose Init
 * and Shutdown calls go straight to the native implementation through the _CWindowHandler
 * contract. Its events arrive through the dispatch-only source interface __CWindowHandler.
 * __CWindowHandler_SinkHelper implements that interface and forwards each of the four callbacks to
 * the managed delegate stored in the matching field, or does nothing when that field is null. The
 * four delegate types mirror the callback signatures parameter for parameter, so forwarding needs
 * no conversion.
 */
namespace PelvoRio
{
    /// <summary>
    /// ClassInterfaceType.None stops the runtime from exposing an automatic class interface, so COM
    /// callers see this object only through __CWindowHandler. The hidden flag keeps it out of
    /// type-library browsers.
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class __CWindowHandler_SinkHelper : global::PelvoRio.__CWindowHandler
    {
        /// <summary>
        /// The constructor sets this to zero and no method in this class reads it, so any meaning
        /// it carries comes from code outside the class.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// There is one public delegate field per event, so the owner can assign or combine
        /// handlers directly. A null field means that event is ignored.
        /// </summary>
        public global::PelvoRio.__CWindowHandler_WindowActivatedEventHandler m_WindowActivatedDelegate;
        public global::PelvoRio.__CWindowHandler_WindowClosingEventHandler m_WindowClosingDelegate;
        public global::PelvoRio.__CWindowHandler_WindowCreatedEventHandler m_WindowCreatedDelegate;
        public global::PelvoRio.__CWindowHandler_WindowMovedEventHandler m_WindowMovedDelegate;
        /// <summary>
        /// The constructor is internal, so only this assembly can create sinks. The explicit resets
        /// repeat the field defaults and leave the helper with no handlers and a zero cookie.
        /// </summary>
        internal __CWindowHandler_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_WindowActivatedDelegate = null;
            this.m_WindowClosingDelegate = null;
            this.m_WindowCreatedDelegate = null;
            this.m_WindowMovedDelegate = null;
        }

        /// <summary>
        /// The COM source calls this through DispId 1, passing the window gaining focus first and
        /// the one losing it second. Both pass to the delegate in the same order, and the call
        /// returns quietly when no handler is set.
        /// </summary>
        public void WindowActivated(global::EnvDTE.Window a, global::EnvDTE.Window b)
        {
            if ((this.m_WindowActivatedDelegate != null))
            {
                this.m_WindowActivatedDelegate(a, b);
            }
        }

        /// <summary>
        /// Forwards the closing window unchanged. Without a handler the notification is dropped.
        /// </summary>
        public void WindowClosing(global::EnvDTE.Window a)
        {
            if ((this.m_WindowClosingDelegate != null))
            {
                this.m_WindowClosingDelegate(a);
            }
        }

        /// <summary>
        /// Same null-guarded forwarding, for a newly created window.
        /// </summary>
        public void WindowCreated(global::EnvDTE.Window a)
        {
            if ((this.m_WindowCreatedDelegate != null))
            {
                this.m_WindowCreatedDelegate(a);
            }
        }

        /// <summary>
        /// The four integers are positional: b, c, d and e become the delegate's Top, Left, Width
        /// and Height. So WindowMoved(w, 10, 20, 300, 200) reaches the handler as Top 10, Left 20,
        /// Width 300, Height 200, and reordering them here would misreport the geometry without any
        /// error.
        /// </summary>
        public void WindowMoved(global::EnvDTE.Window a, int b, int c, int d, int e)
        {
            if ((this.m_WindowMovedDelegate != null))
            {
                this.m_WindowMovedDelegate(a, b, c, d, e);
            }
        }
    }

    /// <summary>
    /// ComVisible(false) hides these delegate types from COM, since they serve only managed
    /// subscribers. Their In and MarshalAs(Interface) attributes match the event interface, so
    /// window arguments are marshalled as interface pointers.
    /// </summary>
    [global::System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __CWindowHandler_WindowActivatedEventHandler([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::EnvDTE.Window GotFocus, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::EnvDTE.Window LostFocus);

    [global::System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __CWindowHandler_WindowClosingEventHandler([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::EnvDTE.Window Window);

    [global::System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __CWindowHandler_WindowCreatedEventHandler([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::EnvDTE.Window Window);

    /// <summary>
    /// The parameter order Top, Left, Width, Height must match DispId 4 of __CWindowHandler and the
    /// sink helper's positional forwarding.
    /// </summary>
    [global::System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __CWindowHandler_WindowMovedEventHandler([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::EnvDTE.Window Window, [global::System.Runtime.InteropServices.InAttribute()] int Top, [global::System.Runtime.InteropServices.InAttribute()] int Left, [global::System.Runtime.InteropServices.InAttribute()] int Width, [global::System.Runtime.InteropServices.InAttribute()] int Height);

    /// <summary>
    /// This is a dual contract, so callers may bind through either the vtable or IDispatch. Its
    /// methods carry the same DispIds as the matching methods on CWindowHandlerClass.
    /// </summary>
    [global::System.Runtime.InteropServices.GuidAttribute("2E2D6E6F-9B44-4D90-8EC7-D4C6839EF068")]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable | global::System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | global::System.Runtime.InteropServices.TypeLibTypeFlags.FDual | global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public interface _CWindowHandler
    {
        /// <summary>
        /// The DTE is passed by reference, so the COM implementation is allowed to write a
        /// different reference back into the caller's variable.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Init([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::EnvDTE.DTE DTEObject);

        /// <summary>
        /// Takes no arguments and returns nothing. Like Init, its body runs inside the COM object.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Shutdown();
    }

    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [global::System.Runtime.InteropServices.GuidAttribute("0C606BD8-9E26-4E4A-A042-23870FA32E75")]
    [global::System.Runtime.InteropServices.ComSourceInterfaces("PelvoRio.__CWindowHandler\0\0")]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public partial class CWindowHandlerClass : global::PelvoRio._CWindowHandler, global::PelvoRio.CWindowHandler, global::PelvoRio.__CWindowHandler_Event
    {
        /// <summary>
        /// The ComSourceInterfaces attribute on this class names __CWindowHandler, with the list
        /// ended by a double null, as its event interface, which is why the sink helper implements
        /// that interface. Extern with InternalCall routes these calls to the COM object rather
        /// than to managed code, and the DispIds must stay equal to those on _CWindowHandler.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Init([global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref global::EnvDTE.DTE DTEObject);

        [global::System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Shutdown();
    }

    /// <summary>
    /// This is a dispatch-only event interface: the COM source invokes it through IDispatch by
    /// DispId 1 to 4. The numbers, not the method names, decide which sink method runs.
    /// </summary>
    [global::System.Runtime.InteropServices.GuidAttribute("FF6A9059-5565-4794-BA24-D2576A6E58B9")]
    [global::System.Runtime.InteropServices.InterfaceTypeAttribute(global::System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch)]
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable | global::System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [global::System.Runtime.InteropServices.ComImportAttribute()]
    public interface __CWindowHandler
    {
        /// <summary>
        /// PreserveSig keeps each signature exactly as declared instead of turning a failure
        /// HRESULT into an exception.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(1)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void WindowActivated([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::EnvDTE.Window GotFocus, [global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::EnvDTE.Window LostFocus);

        [global::System.Runtime.InteropServices.DispIdAttribute(2)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void WindowClosing([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::EnvDTE.Window Window);

        [global::System.Runtime.InteropServices.DispIdAttribute(3)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void WindowCreated([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::EnvDTE.Window Window);

        /// <summary>
        /// WindowMoved carries the window plus four integers in Top, Left, Width, Height order, and
        /// the sink helper relies on that order.
        /// </summary>
        [global::System.Runtime.InteropServices.DispIdAttribute(4)]
        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void WindowMoved([global::System.Runtime.InteropServices.InAttribute()] [global::System.Runtime.InteropServices.MarshalAsAttribute(global::System.Runtime.InteropServices.UnmanagedType.Interface)] global::EnvDTE.Window Window, [global::System.Runtime.InteropServices.InAttribute()] int Top, [global::System.Runtime.InteropServices.InAttribute()] int Left, [global::System.Runtime.InteropServices.InAttribute()] int Width, [global::System.Runtime.InteropServices.InAttribute()] int Height);
    }
}
