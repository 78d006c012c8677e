/*
 * Declares the COM interop types through which managed code drives a native window-handler class
 * and receives its window events. CWindowHandlerClass has runtime-supplied Init and Shutdown
 * methods, with Init taking a DTE object by reference. The dispatch interface __CWindowHandler
 * carries four window events, and __CWindowHandler_SinkHelper implements it by forwarding each
 * call to a matching delegate field.
 */
namespace GalbeVex2K3
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using EnvDTE;

    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("95441573-01BF-4969-BB6F-39B5D334FCB5"), TypeLibType(2), ComSourceInterfaces("GalbeVex2K3.__CWindowHandler\0\0")]
    public partial class CWindowHandlerClass : _CWindowHandler, CWindowHandler, __CWindowHandler_Event
    {
        /// <summary>
        /// The runtime supplies the body through COM. The DispId matches _CWindowHandler.Init, so a
        /// late-bound call by id reaches this same member.
        /// </summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject);
        /// <summary>
        /// Paired by DispId with _CWindowHandler.Shutdown in the same way as Init.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030001)]
        public virtual extern void Shutdown();
    }

    /// <summary>
    /// The class implements this interface, and its DispIds must stay equal to the class's for
    /// dispatch calls to resolve.
    /// </summary>
    [ComImport, Guid("4E6BA15E-46C4-4146-8CB9-34CA9BEF6885"), TypeLibType((short) 0x10d0)]
    public interface _CWindowHandler
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030001)]
        void Shutdown();
    }

    /// <summary>
    /// Each delegate's parameters mirror one __CWindowHandler method. ComVisible(false) keeps the
    /// delegates out of what COM sees.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CWindowHandler_WindowActivatedEventHandler([In, MarshalAs(UnmanagedType.Interface)] Window GotFocus, [In, MarshalAs(UnmanagedType.Interface)] Window LostFocus);

    [ComVisible(false)]
    public delegate void __CWindowHandler_WindowClosingEventHandler([In, MarshalAs(UnmanagedType.Interface)] Window Window);

    [ComVisible(false)]
    public delegate void __CWindowHandler_WindowCreatedEventHandler([In, MarshalAs(UnmanagedType.Interface)] Window Window);

    /// <summary>
    /// Top, Left, Width and Height arrive as plain ints in that order, matching WindowMoved.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CWindowHandler_WindowMovedEventHandler([In, MarshalAs(UnmanagedType.Interface)] Window Window, [In] int Top, [In] int Left, [In] int Width, [In] int Height);

    /// <summary>
    /// ClassInterfaceType.None exposes only the implemented __CWindowHandler interface to COM, with
    /// no generated class interface.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class __CWindowHandler_SinkHelper : __CWindowHandler
    {
        /// <summary>
        /// Each delegate field is public so outside code can attach a handler. A null field means
        /// that event has no subscriber.
        /// </summary>
        public __CWindowHandler_WindowMovedEventHandler m_WindowMovedDelegate;
        public __CWindowHandler_WindowCreatedEventHandler m_WindowCreatedDelegate;
        public __CWindowHandler_WindowClosingEventHandler m_WindowClosingDelegate;
        public __CWindowHandler_WindowActivatedEventHandler m_WindowActivatedDelegate;
        /// <summary>
        /// Starts at zero. Nothing in this class reads it.
        /// </summary>
        public int m_dwCookie;

        internal __CWindowHandler_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_WindowMovedDelegate = null;
            this.m_WindowCreatedDelegate = null;
            this.m_WindowClosingDelegate = null;
            this.m_WindowActivatedDelegate = null;
        }

        public void WindowActivated(Window gotFocus, Window lostFocus)
        {
            // Checking for null drops an event silently when no handler is attached, instead of
            // throwing NullReferenceException back into the COM caller.
            if (this.m_WindowActivatedDelegate != null)
            {
                this.m_WindowActivatedDelegate(gotFocus, lostFocus);
            }
        }

        public void WindowClosing(Window window)
        {
            if (this.m_WindowClosingDelegate != null)
            {
                this.m_WindowClosingDelegate(window);
            }
        }

        public void WindowCreated(Window window)
        {
            if (this.m_WindowCreatedDelegate != null)
            {
                this.m_WindowCreatedDelegate(window);
            }
        }

        public void WindowMoved(Window window, int top, int left, int width, int height)
        {
            if (this.m_WindowMovedDelegate != null)
            {
                // The five arguments pass through unchanged, in the same order they arrived.
                this.m_WindowMovedDelegate(window, top, left, width, height);
            }
        }
    }

    /// <summary>
    /// The caller dispatches through IDispatch by id, so DispIds 1 to 4, not the method names,
    /// decide which method runs.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), Guid("ED5362EC-E431-4ADA-BEAE-DC45A6D6276B"), TypeLibType((short) 0x1090)]
    public interface __CWindowHandler
    {
        /// <summary>
        /// PreserveSig keeps this signature as declared, without HRESULT-to-exception rewriting.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType=MethodCodeType.Runtime)]
        void WindowActivated([In, MarshalAs(UnmanagedType.Interface)] Window GotFocus, [In, MarshalAs(UnmanagedType.Interface)] Window LostFocus);
        [DispId(2), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType=MethodCodeType.Runtime)]
        void WindowClosing([In, MarshalAs(UnmanagedType.Interface)] Window Window);
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType=MethodCodeType.Runtime)]
        void WindowCreated([In, MarshalAs(UnmanagedType.Interface)] Window Window);
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        void WindowMoved([In, MarshalAs(UnmanagedType.Interface)] Window Window, [In] int Top, [In] int Left, [In] int Width, [In] int Height);
    }
}
