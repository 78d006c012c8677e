/*
 * A COM coclass wrapper whose four methods have no managed body: the runtime forwards each call to
 * the native component registered under the Guid below, so every result comes from that component.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using DAO360;


namespace DraraRen
{
    /// <summary>
    /// With ClassInterfaceType.None no class interface is generated, so callers reach these members
    /// through _CEnvironment or CEnvironment.
    /// </summary>
    [ComImport]
    [Guid("C09B30C6-8356-4F90-8D68-466C248D7675")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CEnvironmentClass : _CEnvironment, CEnvironment
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        public virtual extern int IsAdministrator();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        public virtual extern bool IsWin64Architecture();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        public virtual extern bool GetOSVersion();
        
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809352)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string OS();
    }
}
