/*
 * Describes a hidden COM collection of ColumnHeader objects. Items can be added, read and removed
 * by a VARIANT index, cleared, and enumerated. It declares no set_Item, so items cannot be
 * replaced through this interface. Calls follow the declared member order, not the dispatch id
 * order, so members must not be reordered.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace MsComCtl.AxtIop
{
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FHidden)]
    [Guid("BDD1F050-858B-11D1-B16A-00C0F0283628")]
    [ComImport]
    public interface IColumnHeaders : System.Collections.IEnumerable
    {
        /// <summary>
        /// A hidden add method under dispatch id 2. It takes the same five optional arguments as
        /// Add but has no Icon parameter.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ColumnHeader Add_PreVB98([Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Index, [Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Key, [Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Text, [Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Width, [Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Alignment);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        void Clear();

        /// <summary>
        /// Read-only Item accessor with no matching put. The VARIANT index is passed by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ColumnHeader get_Item([MarshalAs(UnmanagedType.Struct)] [In] ref object Index);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        void Remove([MarshalAs(UnmanagedType.Struct)] [In] ref object Index);

        /// <summary>
        /// Enumerator under the standard id -4. The custom marshaler converts its IEnumVARIANT into
        /// an IEnumerator so foreach works.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// The visible add method under dispatch id 6. It adds a sixth optional Icon argument; any
        /// omitted argument arrives at COM as a missing value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ColumnHeader Add([Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Index, [Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Key, [Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Text, [Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Width, [Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Alignment, [Optional] [MarshalAs(UnmanagedType.Struct)] [In] ref object Icon);
    }
}
