/*
 * Exposes the COM collection of format conditions to .NET. Add creates a condition and returns it
 * as a JSFmtCondition, Remove takes an index given as a VARIANT, Clear empties the collection, and
 * foreach walks it through the COM enumerator. Every member is forwarded to the COM object.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    [Guid("D6E3DECF-315F-4AB8-897B-F2148DB8352D")]
    [ComImport]
    public interface _JSFmtConditions : IEnumerable
    {
        /// <summary>
        /// Omitting Operator passes jgexEqual through DefaultParameterValue, while omitting Value1
        /// or Value2 passes Type.Missing.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.Interface)]
        JSFmtCondition Add([In] short ColIndex, [Optional, In, DefaultParameterValue(jgexConditionOperatorConstants.jgexEqual)] jgexConditionOperatorConstants Operator, [MarshalAs(UnmanagedType.Struct), Optional, In] object Value1, [MarshalAs(UnmanagedType.Struct), In, Optional] object Value2, [MarshalAs(UnmanagedType.BStr), In, Optional] string Key);
        /// <summary>
        /// Index is marshalled as a VARIANT, so any form the COM object accepts is handed over
        /// unconverted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        void Remove([MarshalAs(UnmanagedType.Struct), In] object Index);
        /// <summary>
        /// The custom marshaler turns the COM enumerator into an IEnumerator, so foreach over the
        /// collection yields the COM items.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809357)]
        void Clear();
    }
}
