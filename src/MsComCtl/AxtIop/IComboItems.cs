/*
 * Describes a hidden COM collection of ComboItem objects. Items are read, replaced and removed
 * through a VARIANT index, added with up to six optional values, and enumerated with foreach.
 * Calls follow the declared member order, so members must keep their positions.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace MsComCtl.AxtIop
{
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden)]
    [Guid("DD9DA662-8594-11D1-B16A-00C0F0283628")]
    [ComImport]
    public interface IComboItems : System.Collections.IEnumerable
    {
        /// <summary>
        /// Get half of the Item property under dispatch id 28. It is marked non-browsable, so
        /// object browsers do not list it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
        [DispId(28)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ComboItem get_Item([MarshalAs(UnmanagedType.Struct)] [In] ref object Index);

        /// <summary>
        /// Put half sharing dispatch id 28 with get_Item; it replaces the ComboItem found at the
        /// given index.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(28)]
        [TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
        void set_Item([MarshalAs(UnmanagedType.Struct)] [In] ref object Index, [MarshalAs(UnmanagedType.Interface)] [In] ComboItem ppComboItem);

        /// <summary>
        /// Index, Key, Text, Image, SelImage and Indentation are all optional; omitted ones go to
        /// COM as missing values by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(25)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ComboItem Add([MarshalAs(UnmanagedType.Struct)] [In] [Optional] ref object Index, [MarshalAs(UnmanagedType.Struct)] [In] [Optional] ref object Key, [MarshalAs(UnmanagedType.Struct)] [In] [Optional] ref object Text, [MarshalAs(UnmanagedType.Struct)] [In] [Optional] ref object Image, [MarshalAs(UnmanagedType.Struct)] [In] [Optional] ref object SelImage, [MarshalAs(UnmanagedType.Struct)] [In] [Optional] ref object Indentation);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(26)]
        void Clear();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(29)]
        void Remove([MarshalAs(UnmanagedType.Struct)] [In] ref object Index);

        /// <summary>
        /// Hidden member with dispatch id -4 whose IEnumVARIANT result is marshaled into an
        /// IEnumerator for foreach.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        System.Collections.IEnumerator GetEnumerator();
    }
}
