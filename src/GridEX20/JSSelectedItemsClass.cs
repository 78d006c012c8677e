/*
 * Wraps the grid's native collection of selected rows. Rows can be added or removed by bookmark,
 * row index or row position, the collection can be cleared, and it can be walked with foreach.
 * Each member is an InternalCall stub forwarded to the COM object.
 */
namespace GridEX20;

using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.CustomMarshalers;
using stdole;

/// <summary>
/// GetEnumerator uses DispId -4, the standard COM new-enum id. Its EnumeratorToEnumVariantMarshaler
/// adapts the native enumerator to IEnumerator, which is what lets the IEnumerable implementation
/// drive foreach.
/// </summary>
[ClassInterface(ClassInterfaceType.None)]
[Guid("3E28E9C7-A265-41D6-B6EA-132B62605C75")]
[ComImport]
public class JSSelectedItemsClass : _JSSelectedItems, JSSelectedItems, IEnumerable
{

    // Methods:
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(-4)]
    [TypeLibFunc(TypeLibFuncFlags.FHidden)]
    [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
    public virtual extern IEnumerator GetEnumerator();

    /// <summary>
    /// Bookmarks cross as VARIANTs, so the argument is passed as a plain object.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809346)]
    public virtual extern void AddBookmark([In][MarshalAs(UnmanagedType.Struct)] object Bookmark);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809347)]
    public virtual extern void AddRowIndex([In] int RowIndex);

    /// <summary>
    /// Add takes a row position, which differs from the row index used by AddRowIndex and
    /// RemoveRowIndex; RemoveRowPosition is its removal counterpart.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809348)]
    public virtual extern void Add([In] int RowPosition);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809352)]
    public virtual extern void RemoveRowIndex([In] int RowIndex);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809355)]
    public virtual extern void Clear();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809356)]
    public virtual extern void RemoveRowPosition([In] int RowPosition);

    /// <summary>
    /// Remove takes a plain Index, a parameter separate from both RowIndex and RowPosition.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809357)]
    public virtual extern void Remove([In] int Index);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809358)]
    public virtual extern void RemoveBookmark([In][MarshalAs(UnmanagedType.Struct)] object Bookmark);
}
