/*
 * Declares the interop types for a COM class that exposes Init, SpyCommand and Shutdown and raises
 * BeforeExecute and AfterExecute events through a dispatch source interface. Methods on
 * CCommandsSpyClass are extern, so the runtime routes calls to the COM object. The sink helper
 * implements the source interface and forwards each incoming event to its stored delegate. The two
 * delegate types mirror those event signatures, so arguments pass through unchanged.
 */
namespace SolvoRa {
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    
    
    /// <summary>
    /// Receives the COM event calls and hands each one to the delegate field for that event; it is
    /// hidden from type-library browsers.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __CCommandsSpy_SinkHelper : __CCommandsSpy {
        
        /// <summary>
        /// When this is null, BeforeExecute calls are ignored; the same holds for AfterExecute and
        /// the next field.
        /// </summary>
        public __CCommandsSpy_BeforeExecuteEventHandler m_BeforeExecuteDelegate;
        
        public __CCommandsSpy_AfterExecuteEventHandler m_AfterExecuteDelegate;
        
        /// <summary>
        /// Set to zero by the constructor; no other member of this class reads or writes it.
        /// </summary>
        public System.Int32 m_dwCookie;
        
        /// <summary>
        /// e goes by reference, so a handler that sets it to true changes the CancelDefault flag
        /// the COM caller sees. If several handlers are combined, each sees the value left by the
        /// one before. With no handler, e keeps the caller's value.
        /// </summary>
        public void BeforeExecute(string a, System.Int32 b, object c, object d, ref bool e) {
            if ((this.m_BeforeExecuteDelegate != null)) {
                this.m_BeforeExecuteDelegate(a, b, c, d, ref e);
            }
        }
        
        public void AfterExecute(string a, System.Int32 b, object c, object d) {
            if ((this.m_AfterExecuteDelegate != null)) {
                this.m_AfterExecuteDelegate(a, b, c, d);
            }
        }
        
        /// <summary>
        /// Being internal, only code in this assembly can create a sink, and it starts with no
        /// handlers.
        /// </summary>
        internal __CCommandsSpy_SinkHelper() {
            this.m_dwCookie = 0;
            this.m_BeforeExecuteDelegate = null;
            this.m_AfterExecuteDelegate = null;
        }
    }
    
    [ComImport()]
    [Guid("C1070A49-8646-46F0-92CF-63FD950DA2A6")]
    [ClassInterface(((short)(0)))]
    [ComSourceInterfaces("SolvoRa.__CCommandsSpy\0\0")]
    [TypeLibType(((System.Int16)(2)))]
    public partial class CCommandsSpyClass : _CCommandsSpy, CCommandsSpy, __CCommandsSpy_Event {
        
        /// <summary>
        /// Each argument is an in/out interface reference, so the COM side can replace the object
        /// held by the caller's variable.
        /// </summary>
        [DispId(1610809344)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [In, Out, MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM);
        
        /// <summary>
        /// Both arguments are optional and passed in/out, so any values the COM side changes are
        /// copied back.
        /// </summary>
        [DispId(1610809345)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void SpyCommand([In, Out, Optional, DefaultParameterValue("{00000000-0000-0000-0000-000000000000}"), MarshalAs(UnmanagedType.BStr)] ref string Guid, [In, Out, Optional, DefaultParameterValue(((int)(0)))] ref int ID);
        
        [DispId(1610809346)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        public virtual extern void Shutdown();
    }
    
    /// <summary>
    /// The class implements this interface, and its methods carry the same DispIds as those
    /// declared on the class.
    /// </summary>
    [ComImport()]
    [Guid("FE466A17-331E-4898-A9C3-C7B95B391946")]
    [TypeLibType(((System.Int16)(4304)))]
    public interface _CCommandsSpy {
        
        [DispId(1610809344)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [In, Out, MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM);
        
        [DispId(1610809345)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void SpyCommand([In, Out, Optional, DefaultParameterValue("{00000000-0000-0000-0000-000000000000}"), MarshalAs(UnmanagedType.BStr)] ref string Guid, [In, Out, Optional, DefaultParameterValue(((int)(0)))] ref int ID);
        
        [DispId(1610809346)]
        [MethodImplAttribute(MethodImplOptions.InternalCall)]
        void Shutdown();
    }
    
    /// <summary>
    /// This is the event interface named in the class's ComSourceInterfaces attribute.
    /// InterfaceType 2 makes it dispatch-only, so events arrive by DispId 1 and 2.
    /// </summary>
    [ComImport()]
    [Guid("7DE70435-BB67-4741-8BBB-66F497FBE9C4")]
    [InterfaceType(((short)(2)))]
    [TypeLibType(((System.Int16)(4240)))]
    public interface __CCommandsSpy {
        
        [DispId(1)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig |MethodImplOptions.InternalCall)]
        void BeforeExecute([In, MarshalAs(UnmanagedType.BStr)] string Guid, [In] int ID, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomIn, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomOut, [In, Out] ref bool CancelDefault);
        
        [DispId(2)]
        [MethodImplAttribute(MethodImplOptions.PreserveSig |MethodImplOptions.InternalCall)]
        void AfterExecute([In, MarshalAs(UnmanagedType.BStr)] string Guid, [In] int ID, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomIn, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomOut);
    }
    
    /// <summary>
    /// Hidden from COM, this delegate has the same parameters as BeforeExecute, including the
    /// by-reference cancel flag.
    /// </summary>
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __CCommandsSpy_BeforeExecuteEventHandler([In, MarshalAs(UnmanagedType.BStr)] string Guid, [In] int ID, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomIn, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomOut, [In, Out] ref bool CancelDefault);
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __CCommandsSpy_AfterExecuteEventHandler([In, MarshalAs(UnmanagedType.BStr)] string Guid, [In] int ID, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomIn, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomOut);
}
