/*
 * Declares the managed side of a COM object whose methods run in native code: each extern method
 * with InternalCall has no managed body, and the interop runtime forwards it to the COM object by
 * its DispId. The class implements _CCommandsSpy and CCommandsSpy for calls out, and
 * __CCommandsSpy_Event for events. ComSourceInterfaces names __CCommandsSpy as the interface the
 * object calls back through. The DispIds here match those in _CCommandsSpy, so both routes reach
 * the same native method.
 */
using System;
using EnvDTE;
using EnvDTE80;
using DraraRen;
namespace MideNor
{
    [global::System.Runtime.InteropServices.ComImport]
    [global::System.Runtime.InteropServices.ComSourceInterfaces("MideNor.__CCommandsSpy\0\0")]
    [global::System.Runtime.InteropServices.ClassInterface(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    [global::System.Runtime.InteropServices.TypeLibType(global::System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [global::System.Runtime.InteropServices.Guid("6F3C53F2-94AC-42A4-9928-ED2A8DCF7ADE")]
    public partial class CCommandsSpyClass : _CCommandsSpy, CCommandsSpy, __CCommandsSpy_Event
    {
        /// <summary>
        /// All four arguments are marshalled as COM interface pointers and passed [In, Out] by ref,
        /// so the native side can replace any of them and the caller then holds the returned
        /// reference.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809344)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Init(
            [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref DTE2 DTEObject, 
            [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref AddIn AddInObject, 
            [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref CAppSettings AppSettingsObject_HKCU, 
            [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.Interface)] ref CAppSettings AppSettingsObject_HKLM);
        /// <summary>
        /// Guid travels as a BSTR and ID as a plain int; both are [In, Out] by ref, so values the
        /// native method writes back replace the caller's. Both are optional, and callers that omit
        /// them send the declared defaults.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809345)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void SpyCommand([
            global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.DefaultParameterValue("{00000000-0000-0000-0000-000000000000}"), global::System.Runtime.InteropServices.MarshalAs(global::System.Runtime.InteropServices.UnmanagedType.BStr)] 
            ref string Guid, 
            [global::System.Runtime.InteropServices.In, global::System.Runtime.InteropServices.Out, global::System.Runtime.InteropServices.Optional, global::System.Runtime.InteropServices.DefaultParameterValue(((global::System.Int32)(0)))] 
            ref int ID);
        /// <summary>
        /// Takes no arguments and has the last DispId of the three, matching Shutdown in
        /// _CCommandsSpy.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(1610809346)]
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        public virtual extern void Shutdown();
    }
}
