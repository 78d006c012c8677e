namespace CyvaTor
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Registry access of this edition's support library, declared from what its callers use: Init
    /// picks the root key, GetValue reads a value under it (the default when there is none). The
    /// IID and CLSID are not in the files, so the GUIDs are new; the root values are those
    /// DraraRen/Support.cs gives ERegRoot.
    /// </summary>
    [ComImport, Guid("880DE758-2F70-4618-BEFF-859393DE72FA")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CRegistry
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        void Init([In, Out] ref ERegRoot RootKey);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetValue([MarshalAs(UnmanagedType.BStr)] ref string KeyPath, [MarshalAs(UnmanagedType.BStr)] ref string ValueName, [Optional, MarshalAs(UnmanagedType.Struct)] ref object Default);
    }

    [ComImport, Guid("880DE758-2F70-4618-BEFF-859393DE72FA"), CoClass(typeof(CRegistryClass))]
    public interface CRegistry : _CRegistry
    {
    }

    [ComImport, Guid("33B81492-0C0F-4AC3-9734-A509D33473F2"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CRegistryClass : _CRegistry, CRegistry
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        public virtual extern void Init([In, Out] ref ERegRoot RootKey);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetValue([MarshalAs(UnmanagedType.BStr)] ref string KeyPath, [MarshalAs(UnmanagedType.BStr)] ref string ValueName, [Optional, MarshalAs(UnmanagedType.Struct)] ref object Default);
    }

    public enum ERegRoot
    {
        eRegRoot_HKeyClassesRoot = -2147483648,
        eRegRoot_HKeyCurrentConfig = -2147483643,
        eRegRoot_HKeyCurrentUser = -2147483647,
        eRegRoot_HKeyDynData = -2147483642,
        eRegRoot_HKeyLocalMachine = -2147483646,
        eRegRoot_HKeyUsers = -2147483645,
    }
}
