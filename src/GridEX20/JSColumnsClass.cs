/*
 * Wraps the COM column collection, forwarding each call by DispId and returning columns as
 * JSColumn interface pointers. Implementing IEnumerable lets managed code iterate the collection
 * with foreach.
 */
namespace GridEX20
{
    using System;
    using System.Collections;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, Guid("47D907EA-3BDC-4E64-A549-A58C39CC24CA"), ClassInterface(ClassInterfaceType.None)]
    public class JSColumnsClass : _JSColumns, JSColumns, IEnumerable
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        public virtual extern void Clear();
        /// <summary>
        /// Every argument is optional: ColumnType defaults to jgexText and EditType to
        /// jgexEditTextBox.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern JSColumn Add([Optional, MarshalAs(UnmanagedType.BStr), In] string Caption, [In, Optional, DefaultParameterValue(jgexColumnTypeConstants.jgexText)] jgexColumnTypeConstants ColumnType, [In, Optional, DefaultParameterValue(jgexEditTypeConstants.jgexEditTextBox)] jgexEditTypeConstants EditType, [Optional, MarshalAs(UnmanagedType.BStr), In] string Key);
        [DispId(0x60030014), MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern JSColumn ItemByPosition([In] short ColPosition);
        /// <summary>
        /// The argument is a VARIANT, so the call accepts any value that marshals to a VARIANT,
        /// such as an index or a key.
        /// </summary>
        [DispId(0x60030018), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Remove([MarshalAs(UnmanagedType.Struct), In] object vntIndexKey);
        /// <summary>
        /// DispId -4 is the standard new-enumerator id; the custom marshaler turns the COM
        /// enumerator into an IEnumerator so foreach works.
        /// </summary>
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [DispId(-4), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern IEnumerator GetEnumerator();
    }
}
