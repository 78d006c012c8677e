/*
 * Exposes the COM collection of sort keys, each built from a column index and a sort order. Add
 * creates a key and returns a JSSortKey, Remove drops one by short index, Clear empties the
 * collection, and foreach walks it through the COM enumerator.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    [Guid("2B036CD6-D50C-4BD1-ABCD-3BE00769AD04")]
    [ComImport]
    public interface _JSSortKeys : IEnumerable
    {
        /// <summary>
        /// Omitting the optional Index makes C# pass 0, since a short without a default value falls
        /// back to default(short). An omitted Index therefore cannot be told from an explicit 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        JSSortKey Add([In] short ColIndex, [In] jgexSortOrderConstants SortOrder, [In, Optional] short Index);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        void Remove([In] short Index);
        /// <summary>
        /// The custom marshaler wraps the COM enumerator, so foreach over this interface yields the
        /// COM items.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        void Clear();
    }
}
