/*
 * Declares the COM contracts for a command-watching component and bridges its events to .NET
 * delegates. _CCommandsSpy is the callable dual interface with Init, SpyCommand and Shutdown, and
 * CCommandsSpyClass is the creatable class whose extern methods are forwarded by the runtime to
 * the COM object by DispId. __CCommandsSpy is the source dispinterface through which the COM
 * object calls back with BeforeExecute and AfterExecute. __CCommandsSpy_SinkHelper implements that
 * dispinterface and relays each callback to the matching delegate field, so .NET handlers receive
 * the COM events.
 */
namespace CyreDex{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    


    /// <summary>
    ///Interface _CCommandsSpy
    ///<para>Interface implemented by the CCommandsSpy class.</para>
    ///</summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden), Guid("1DD9161F-B63A-4313-B860-382051D9BE62")]
    public interface _CCommandsSpy {
        /// <summary>
        /// These DispId values must match those on the class's methods below, since late-bound
        /// callers reach each member by this id. All four arguments are passed by reference as COM
        /// interface pointers.
        /// </summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        void Init(
            [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, 
            [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, 
            [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, 
            [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM);
        
        /// <summary>
        /// Both parameters are optional, so callers may omit them and take the declared defaults.
        /// Both are passed by reference, so any value the COM side writes back reaches the caller's
        /// variables.
        /// </summary>
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        void SpyCommand(
            [Optional, DefaultParameterValue("{00000000-0000-0000-0000-000000000000}"), MarshalAs(UnmanagedType.BStr)] ref string Guid, 
            [Optional, DefaultParameterValue(0)] ref int ID);
        
        /// <summary>
        /// This completes the same consecutive DispId run as Init and SpyCommand. Keeping these ids
        /// unchanged keeps late-bound calls reaching the same COM member.
        /// </summary>
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        void Shutdown();
    }

    /// <summary>
    ///DispInterface
    ///<para>Source interface of the CCommandsSpy class.</para>
    ///</summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FHidden), Guid("EBC7D924-9834-40E6-BF6E-C61CABD4D663")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __CCommandsSpy {
        
        /// <summary>
        ///Dispatch interface __CCommandsSpy Member BeforeExecute
        ///<para>DISPID 1</para>
        ///</summary>
        [DispId(0x000000001), MethodImpl(MethodImplOptions.InternalCall), PreserveSig()]
        void BeforeExecute([In, MarshalAs(UnmanagedType.BStr)] string Guid, [In] int ID, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomIn, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomOut, [In, Out] ref bool CancelDefault);
        
        /// <summary>
        ///Dispatch interface __CCommandsSpy Member AfterExecute
        ///<para>DISPID 2</para>
        ///</summary>
        [DispId(0x000000002), MethodImpl(MethodImplOptions.InternalCall), PreserveSig()]
        void AfterExecute([In, MarshalAs(UnmanagedType.BStr)] string Guid, [In] int ID, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomIn, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomOut);
    }

    /// <summary>
    ///CoClass CCommandsSpyClass
    ///<para>Implementation class for the _CCommandsSpy interface; raises the events of __CCommandsSpy.</para>
    ///</summary>
    [ComImport, ComSourceInterfaces("CyreDex.__CCommandsSpy\0\0"), Guid("626390AD-8E1B-4E55-BEF0-D18B579F6317"), ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public partial class CCommandsSpyClass : _CCommandsSpy, CCommandsSpy, __CCommandsSpy_Event {
        
        /// <summary>
        ///Dispatch interface _CCommandsSpy Member Init
        ///<para>DISPID 1610809344</para>
        ///</summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM);

        /// <summary>
        ///Dispatch interface _CCommandsSpy Member SpyCommand
        ///<para>DISPID 1610809345</para>
        ///</summary>
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SpyCommand([Optional, DefaultParameterValue("{00000000-0000-0000-0000-000000000000}"), MarshalAs(UnmanagedType.BStr)] ref string Guid, [Optional, DefaultParameterValue(0)] ref int ID);

        /// <summary>
        ///Dispatch interface _CCommandsSpy Member Shutdown
        ///<para>DISPID 1610809346</para>
        ///</summary>
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Shutdown();
    }
    
    /// <summary>
    ///Delegate for member event: BeforeExecute
    ///<para>DISPID 1</para>
    ///</summary>
    [ComVisible(false)]
    public delegate void __CCommandsSpy_BeforeExecuteEventHandler([In, MarshalAs(UnmanagedType.BStr)] string Guid, [In] int ID, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomIn, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomOut, [In, Out] ref bool CancelDefault);

    /// <summary>
    ///Delegate for member event: AfterExecute
    ///<para>DISPID 2</para>
    ///</summary>
    [ComVisible(false)]
    public delegate void __CCommandsSpy_AfterExecuteEventHandler([In, MarshalAs(UnmanagedType.BStr)] string Guid, [In] int ID, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomIn, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomOut);

    /// <summary>
    ///Event Helper Class for Interface __CCommandsSpy
    ///</summary>
    [ClassInterface(ClassInterfaceType.None)]
    internal sealed class __CCommandsSpy_SinkHelper : __CCommandsSpy {
        /// <summary>
        /// The field is public so code outside the helper can store and read it. Here the
        /// constructor only sets it to 0.
        /// </summary>
        public int m_dwCookie;
        
        /// <summary>
        /// This is the target for BeforeExecute callbacks, and a null value makes the callback do
        /// nothing.
        /// </summary>
        public __CCommandsSpy_BeforeExecuteEventHandler m_BeforeExecuteDelegate;

        /// <summary>
        /// This is the target for AfterExecute callbacks, and a null value makes the callback do
        /// nothing.
        /// </summary>
        public __CCommandsSpy_AfterExecuteEventHandler m_AfterExecuteDelegate;

        /// <summary>
        /// The helper starts with no delegates, so a callback that arrives before any handler is
        /// assigned is ignored rather than throwing.
        /// </summary>
        internal __CCommandsSpy_SinkHelper() {
            m_dwCookie = 0;
            m_BeforeExecuteDelegate = null;
            m_AfterExecuteDelegate = null;
        }

        /// <summary>
        /// The COM object calls this through the __CCommandsSpy dispinterface. The arguments go to
        /// the delegate in the same order: Guid as a, ID as b, and the two custom objects as c and
        /// d.
        /// </summary>
        public void AfterExecute(string a, int b, object c, object d) {
            // The null check lets the event fire with no handler attached without raising a
            // NullReferenceException.
            if ((m_AfterExecuteDelegate != null)) {
                m_AfterExecuteDelegate.Invoke(a, b, c, d);
            }
        }

        /// <summary>
        /// Here e carries CancelDefault in both directions. The value the COM caller passes in
        /// reaches the handler, and a handler may change it before it returns to the caller.
        /// </summary>
        public void BeforeExecute(string a, int b, object c, object d, ref bool e) {
            if ((m_BeforeExecuteDelegate != null)) {
                // Passing ref e rather than a copy is what lets a handler's change to
                // CancelDefault reach the COM side. With no handler attached, e keeps the caller's
                // value.
                m_BeforeExecuteDelegate.Invoke(a, b, c, d, ref e);
            }
        }
    }
}
