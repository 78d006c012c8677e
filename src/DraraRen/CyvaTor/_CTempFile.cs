/*
 * Declares a dual COM interface whose Init takes a Prefix and a Path, and whose other two methods
 * return strings as BSTRs.
 */
namespace CyvaTor
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// hands out temporary file names
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("D9609002-831A-4C1A-B0F6-480F8BC866E9")]
    public interface _CTempFile
    {
        /// <summary>
        /// When omitted, Prefix defaults to "???" and Path to an empty string. Both are passed by
        /// reference, so the callee may change them.
        /// </summary>
        [DispId(1610809346)]
        void Init([In] [Out] [Optional] [DefaultParameterValue("???")] [MarshalAs(UnmanagedType.BStr)] ref string Prefix, [In] [Out] [Optional] [DefaultParameterValue("")] [MarshalAs(UnmanagedType.BStr)] ref string Path);

        [DispId(1610809347)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetTempFile();

        [DispId(1610809348)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetTempPath();
    }
}
