/*
 * Gives .NET access to row data held by a COM object. Bookmarks and row indexes come back as
 * VARIANTs, and each column's icon index, display text, cell style and picture are read and
 * written through get_/set_ pairs. GetSubTotal returns a value for one column and an aggregate
 * function. Each get_/set_ pair shares a DispId, so every pair forms the two halves of a property
 * indexed by ColIndex.
 */
using stdole;
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("DD32FD4D-99CA-4A96-9573-B5061A5EB12F")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    [ComImport]
    public interface _JSRowData
    {
        /// <summary>
        /// The VARIANT's runtime type is decided by the COM object, so callers must check it before
        /// casting.
        /// </summary>
        [DispId(1610809388)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetBookmarks();
        [DispId(1610809389)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        object GetRowIndexes();
        /// <summary>
        /// This DispId matches set_IconIndex, not get_DisplayValue, which is declared between them;
        /// the pairs are matched by DispId, not by declaration order.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName, DispId(1745027098)]
        short get_IconIndex([In] short ColIndex);
        [DispId(1745027097)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_DisplayValue([In] short ColIndex);
        /// <summary>
        /// p1 is the new value, and ColIndex picks the column whose icon index is set.
        /// </summary>
        [SpecialName]
        [DispId(1745027098)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void set_IconIndex([In] short ColIndex, [In] short p1);
        [DispId(1745027097)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        void set_DisplayValue([In] short ColIndex, [MarshalAs(UnmanagedType.BStr), In] string p1);
        /// <summary>
        /// The style is read as a BSTR per column, and set_CellStyle writes it through the same
        /// DispId.
        /// </summary>
        [SpecialName]
        [DispId(1745027087)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        string get_CellStyle([In] short ColIndex);
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027087)]
        void set_CellStyle([In] short ColIndex, [In, MarshalAs(UnmanagedType.BStr)] string p1);
        /// <summary>
        /// The picture crosses as a COM interface pointer of the stdole StdPicture type.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName, DispId(1745027076)]
        [return: MarshalAs(UnmanagedType.Interface)]
        StdPicture get_CellPicture([In] short ColIndex);
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027076)]
        void set_CellPicture([In] short ColIndex, [MarshalAs(UnmanagedType.Interface), In] StdPicture p1);
        /// <summary>
        /// AggregateFunction selects the calculation over column ColIndex. The result arrives as a
        /// VARIANT whose type is set by the COM object.
        /// </summary>
        [DispId(1610809396)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        object GetSubTotal([In] short ColIndex, [In] jgexAggregateFunctionConstants AggregateFunction);
    }
}
