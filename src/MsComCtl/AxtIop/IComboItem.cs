/*
 * Exposes one property-put accessor, let_Tag, which passes any value as a VARIANT to the COM combo
 * item through dispatch id 21.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Reflection;

namespace MsComCtl.AxtIop
{
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden)]
    [DefaultMember("_ObjectDefault")]
    [Guid("DD9DA660-8594-11D1-B16A-00C0F0283628")]
    [ComImport]
    public interface IComboItem
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(21)]
        void let_Tag([In] [MarshalAs(UnmanagedType.Struct)] object pvTag);
    }
}
