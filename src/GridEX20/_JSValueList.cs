/*
 * Declares a COM dual interface for a native list of JSValueItem objects. Its methods add an entry
 * built from a VARIANT value with optional text and icon index, clear the list, remove an entry by
 * index or by value, and get an entry by value. Every member forwards its call to the COM object.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace GridEX20
{
    [Guid("4FB5AFD2-D3A7-49AE-9030-B9F049D21055")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface _JSValueList : IEnumerable
    {
        /// <summary>
        /// Dispatch id -4 is the standard COM new-enum slot. The custom marshaler wraps the
        /// returned IEnumVARIANT as an IEnumerator, and this member replaces
        /// IEnumerable.GetEnumerator through new so that foreach goes through it.
        /// </summary>
        [DispId(-4)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();

        [DispId(1610809356)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        JSValueItem Add([In][MarshalAs(UnmanagedType.Struct)] object Value, [MarshalAs(UnmanagedType.BStr)][Optional][In] string Text, [Optional][In] short IconIndex);

        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Clear();

        [DispId(1610809359)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Remove([In] int Index);

        /// <summary>
        /// SpecialName together with the get_ prefix makes this the getter of an ItemByValue
        /// property. The lookup value is passed as a VARIANT.
        /// </summary>
        [DispId(1745027072)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        JSValueItem get_ItemByValue([In][MarshalAs(UnmanagedType.Struct)] object Value);

        [DispId(1610809362)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void RemoveItemByValue([In][MarshalAs(UnmanagedType.Struct)] object Value);
    }
}
