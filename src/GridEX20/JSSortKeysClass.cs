/*
 * Wraps the grid's native collection of sort keys. Add builds a key from a column and a sort
 * order, Remove drops a key by index, Clear empties the collection, and GetEnumerator lets foreach
 * walk the keys. All of the work happens in the COM object.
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
/// The Index parameter of Add is marked Optional, so C# callers may omit it. Add returns the
/// created key as a JSSortKey interface.
/// </summary>
[ClassInterface(ClassInterfaceType.None)]
[Guid("F00F773B-949B-4E1B-94B5-C724E203CE50")]
[ComImport]
public class JSSortKeysClass : _JSSortKeys, JSSortKeys, IEnumerable
{
    // Methods:
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809349)]
    [return: MarshalAs(UnmanagedType.Interface)]
    public virtual extern JSSortKey Add([In] short ColIndex, [In] jgexSortOrderConstants SortOrder, [In][Optional] short Index);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809350)]
    public virtual extern void Remove([In] short Index);

    /// <summary>
    /// DispId -4 is the standard COM new-enum id, and the custom marshaler adapts the native
    /// enumerator to IEnumerator for foreach.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(-4)]
    [TypeLibFunc(TypeLibFuncFlags.FHidden)]
    [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
    public virtual extern IEnumerator GetEnumerator();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809353)]
    public virtual extern void Clear();
}
