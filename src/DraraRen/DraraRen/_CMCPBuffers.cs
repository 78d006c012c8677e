/*
 * Declares two COM calls against a DAO database. GetMCPBuffer returns a BStr for a 16-bit Index.
 * LetMCPBuffer passes a Code string for an Index and returns a Variant.
 */
namespace DraraRen
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("27869008-16E5-4A97-97D4-DAE8F0FC5D97")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CMCPBuffers
    {
        [DispId(0x60010000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetMCPBuffer([MarshalAs(UnmanagedType.Interface)] ref DAO.Database gDbCode, ref short Index);
        [DispId(0x60010001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object LetMCPBuffer([MarshalAs(UnmanagedType.Interface)] ref DAO.Database gDbCode, ref short Index, [In, MarshalAs(UnmanagedType.BStr)] ref string Code);
    }
}
