/*
 * Defines the event contract of the COM object. The __CCommandsSpy dispatch interface is what the
 * native object calls when a command runs, and the two delegate types let managed code subscribe
 * to those calls. Each call carries the command's Guid and ID and two IDispatch objects.
 */
using System;
using System.Runtime.InteropServices;

namespace MideNor
{
    /// <summary>
    /// ComVisible(false) keeps this delegate out of COM. CancelDefault is [In, Out] by ref, so a
    /// value a handler writes flows back to the native caller.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CCommandsSpy_BeforeExecuteEventHandler([In, MarshalAs(UnmanagedType.BStr)] string Guid, [In] int ID, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomIn, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomOut, [In, Out] ref bool CancelDefault);

    /// <summary>
    /// Has the same shape as BeforeExecute but returns nothing to the caller, since it has no ref
    /// argument.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CCommandsSpy_AfterExecuteEventHandler([In, MarshalAs(UnmanagedType.BStr)] string Guid, [In] int ID, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomIn, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomOut);

    /// <summary>
    /// InterfaceIsIDispatch means callbacks come through IDispatch::Invoke and are matched only by
    /// DispId, so 1 and 2 below must not change.
    /// </summary>
    [ComImport]
    [Guid("B132B62F-A7D2-41FF-80A6-B3473A560845")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __CCommandsSpy
    {
        /// <summary>
        /// PreserveSig stops the runtime from turning a failing HRESULT into an exception for this
        /// call.
        /// </summary>
        [DispId(1)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void BeforeExecute([In, MarshalAs(UnmanagedType.BStr)] string Guid, [In] int ID, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomIn, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomOut, [In, Out] ref bool CancelDefault);

        [DispId(2)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.PreserveSig | System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void AfterExecute([In, MarshalAs(UnmanagedType.BStr)] string Guid, [In] int ID, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomIn, [In, MarshalAs(UnmanagedType.IDispatch)] object CustomOut);
    }
}
