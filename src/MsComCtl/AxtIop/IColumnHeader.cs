/*
 * Exposes one property-put accessor, let_Tag, which passes any value as a VARIANT to the COM
 * column header through dispatch id 6.
 */
using System.Runtime.InteropServices;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace MsComCtl.AxtIop
{
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    [Guid("BDD1F051-858B-11D1-B16A-00C0F0283628")]
    [DefaultMember("Default")]
    [ComImport]
    public interface IColumnHeader
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(6)]
        void let_Tag([In] [MarshalAs(UnmanagedType.Struct)] object pvTag);
    }
}
