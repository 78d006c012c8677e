namespace SolvaRen
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Registry access of this edition's support library, declared from what its callers use: Init
    /// picks the root key, GetValue reads a value under it (the default when there is none). The
    /// IID and CLSID are not in the files, so the GUIDs are new; the root values are those
    /// DraraRen/Support.cs gives ERegRoot.
    /// </summary>
    [ComImport, Guid("4AF92809-CF4E-4F57-8A69-E82F93BEB3E3")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CRegistry
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        void Init([In, Out] ref ERegRoot RootKey);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetValue([In, Out, MarshalAs(UnmanagedType.BStr)] ref string KeyPath, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ValueName, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object Default);
    }

    [ComImport, Guid("4AF92809-CF4E-4F57-8A69-E82F93BEB3E3"), CoClass(typeof(CRegistryClass))]
    public interface CRegistry : _CRegistry
    {
    }

    [ComImport, Guid("A84DF333-7056-4509-9F66-518D44EF878D"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CRegistryClass : _CRegistry, CRegistry
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        public virtual extern void Init([In, Out] ref ERegRoot RootKey);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetValue([In, Out, MarshalAs(UnmanagedType.BStr)] ref string KeyPath, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ValueName, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object Default);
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
