/*
 * Exposes the COM collection of grouping entries. Add takes a column index and a sort order and
 * returns a JSGroup, Remove drops one by short index, Clear empties the collection, and foreach
 * walks it through the COM enumerator.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("CE7DB260-A2C3-4BC7-9026-C391DF32A29B")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    [ComImport]
    public interface _JSGroups : IEnumerable
    {
        /// <summary>
        /// Index is an optional short with no default value, so omitting it makes C# pass 0 rather
        /// than Type.Missing. The COM object therefore cannot tell an omitted Index from an
        /// explicit 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        [return: MarshalAs(UnmanagedType.Interface)]
        JSGroup Add([In] short ColIndex, [In] jgexSortOrderConstants SortOrder, [In, Optional] short Index);
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Clear();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        void Remove([In] short Index);
        /// <summary>
        /// DispId -4 marks the new-enum member, and the custom marshaler adapts it to IEnumerator.
        /// </summary>
        [DispId(-4)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
    }
}
