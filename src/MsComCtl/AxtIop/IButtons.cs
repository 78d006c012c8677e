/*
 * Describes a COM collection of Button objects. An item is read, replaced or removed through a
 * VARIANT index that can carry a number or a key. Add takes five optional VARIANTs and returns the
 * new Button. Calls through this interface follow the order of its declared members, so that order
 * must be kept.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace MsComCtl.AxtIop
{
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("66833FE7-8583-11D1-B16A-00C0F0283628")]
    [ComImport]
    public interface IButtons : System.Collections.IEnumerable
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Button get_Item([MarshalAs(UnmanagedType.Struct)] [In] ref object Index);

        /// <summary>
        /// Pairs with get_Item under dispatch id 2, forming one Item property with get and put
        /// accessors.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(2)]
        void set_Item([MarshalAs(UnmanagedType.Struct)] [In] ref object Index, [MarshalAs(UnmanagedType.Interface)] [In] Button ppButton);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        void Remove([MarshalAs(UnmanagedType.Struct)] [In] ref object Index);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        void Clear();

        /// <summary>
        /// Index, Key, Caption, Style and Image may each be left out; omitted ones reach COM as
        /// missing values by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Button Add([Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Index, [Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Key, [Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Caption, [Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Style, [Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Image);

        /// <summary>
        /// Hidden enumerator member (id -4) whose IEnumVARIANT is marshaled into an IEnumerator for
        /// foreach.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        System.Collections.IEnumerator GetEnumerator();
    }
}
