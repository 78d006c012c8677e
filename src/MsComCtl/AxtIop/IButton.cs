/*
 * Exposes a single property-put accessor, let_Tag, which hands any value to the COM button object
 * as a VARIANT through dispatch id 1.
 */
using System.Runtime.InteropServices;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace MsComCtl.AxtIop
{
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [DefaultMember("_ObjectDefault")]
    [Guid("66833FE9-8583-11D1-B16A-00C0F0283628")]
    [ComImport]
    public interface IButton
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1)]
        void let_Tag([In] [MarshalAs(UnmanagedType.Struct)] object pvTag);
    }
}
