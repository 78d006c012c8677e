/*
 * Declares the hidden default interface of the COM object. Because it is FDual, it can be called
 * through its vtable or through IDispatch by DispId. CCommandsSpyClass repeats these three methods
 * with the same DispIds.
 */
using System;
using EnvDTE;
using EnvDTE80;
using System.Runtime.InteropServices;

namespace MideNor
{
    /// <summary>
    /// The Guid identifies this interface to COM, and FNonExtensible means no members can be added
    /// at run time.
    /// </summary>
    [ComImport]
    [Guid("BCAAD45F-FE51-486E-A151-E9F862CC8C55")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CCommandsSpy
    {
        /// <summary>
        /// All four objects go across as COM interface pointers, passed by ref in both directions.
        /// </summary>
        [DispId(1610809344)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE2 DTEObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref AddIn AddInObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM);

        /// <summary>
        /// Optional arguments let callers omit Guid and ID; the declared defaults are then sent.
        /// </summary>
        [DispId(1610809345)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void SpyCommand([In, Out, Optional, DefaultParameterValue("{00000000-0000-0000-0000-000000000000}"), MarshalAs(UnmanagedType.BStr)] ref string Guid, [In, Out, Optional, DefaultParameterValue(0)] ref int ID);

        /// <summary>
        /// Has no parameters and no PreserveSig, so a failing HRESULT surfaces as an exception.
        /// </summary>
        [DispId(1610809346)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        void Shutdown();
    }
}
