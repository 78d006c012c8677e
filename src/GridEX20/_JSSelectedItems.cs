/*
 * Exposes the COM collection of selected rows. Rows are added by bookmark (a VARIANT), by row
 * index or by row position, each an int, and removed through the matching Remove member or through
 * Remove by Index. Clear empties the collection, foreach walks it through the COM enumerator, and
 * every call is forwarded to the COM object.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("42605059-5622-4CEA-8C13-12F25032DA20")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    [ComImport]
    public interface _JSSelectedItems : IEnumerable
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(-4)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
        /// <summary>
        /// The bookmark goes as a VARIANT, so it is handed over unconverted and must match the form
        /// the COM object uses.
        /// </summary>
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void AddBookmark([MarshalAs(UnmanagedType.Struct), In] object Bookmark);
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void AddRowIndex([In] int RowIndex);
        /// <summary>
        /// Add takes a row position. A row index goes through AddRowIndex and a bookmark through
        /// AddBookmark.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        void Add([In] int RowPosition);
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void RemoveRowIndex([In] int RowIndex);
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Clear();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809356)]
        void RemoveRowPosition([In] int RowPosition);
        /// <summary>
        /// Index is a separate parameter from RowIndex and RowPosition. To remove by row index or
        /// by position, use RemoveRowIndex or RemoveRowPosition.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809357)]
        void Remove([In] int Index);
        /// <summary>
        /// The VARIANT bookmark is passed as given, so it must match the value used when the row
        /// was added by bookmark.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809358)]
        void RemoveBookmark([In, MarshalAs(UnmanagedType.Struct)] object Bookmark);
    }
}
