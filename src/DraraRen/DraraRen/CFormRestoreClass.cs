/*
 * Wraps a native COM object configured with a CAppSettings instance and three bool properties.
 * Init supplies the settings and a centering default. GetPosition and SavePosition each take a
 * form as an IDispatch object. All bodies are forwarded by the runtime to the registered
 * component.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using DAO360;


namespace DraraRen
{
    [ComImport]
    [Guid("1C396BE8-0FF8-419C-8CC2-46F6FBDFE01C")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CFormRestoreClass : _CFormRestore, CFormRestore
    {
        /// <summary>
        /// The return is marshalled as UnmanagedType.Struct, a VARIANT, so it arrives as a boxed
        /// object whose runtime type depends on the component. CenteredByDefault defaults to true
        /// when omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object Init([MarshalAs(UnmanagedType.Interface)] [In] [Out] ref CAppSettings AppSettings, [Optional] [DefaultParameterValue(true)] [In] [Out] ref bool CenteredByDefault);
        
        /// <summary>
        /// This pair shares DispId 1745027075. The interface is passed by reference, so the
        /// component may replace the caller's CAppSettings reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027075)]
        public virtual extern void set_AppSettings([MarshalAs(UnmanagedType.Interface)] [In] [Out] ref CAppSettings p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027075)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern CAppSettings get_AppSettings();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027074)]
        public virtual extern void set_CenteredByDefault([In] [Out] ref bool p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027074)]
        public virtual extern bool get_CenteredByDefault();
        
        /// <summary>
        /// NeverStartMinimized is one COM property on DispId 1745027072. Its setter takes the bool
        /// by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027072)]
        public virtual extern void set_NeverStartMinimized([In] [Out] ref bool p0);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027072)]
        public virtual extern bool get_NeverStartMinimized();
        
        /// <summary>
        /// FormObject is marshalled as IDispatch, so the form must expose a dispatch interface for
        /// the component to call into it late-bound. SavePosition below takes it the same way.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        public virtual extern void GetPosition([MarshalAs(UnmanagedType.IDispatch)] [In] [Out] ref object FormObject);
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        public virtual extern void SavePosition([MarshalAs(UnmanagedType.IDispatch)] [In] [Out] ref object FormObject);
    }
}
