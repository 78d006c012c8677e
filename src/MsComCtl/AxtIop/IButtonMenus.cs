/*
 * Describes a COM collection of ButtonMenu objects. Items are read, replaced and removed by a
 * VARIANT index, added with optional index, key and text, and enumerated with foreach. Calls
 * through this interface follow the order of its declared members, so that order must be kept.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace MsComCtl.AxtIop
{
    [TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [Guid("66833FEB-8583-11D1-B16A-00C0F0283628")]
    [ComImport]
    public interface IButtonMenus : System.Collections.IEnumerable
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ButtonMenu get_Item([MarshalAs(UnmanagedType.Struct)] [In] ref object Index);

        /// <summary>
        /// Shares dispatch id 2 with get_Item, making the pair one Item property with a get and a
        /// put.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(2)]
        void set_Item([MarshalAs(UnmanagedType.Struct)] [In] ref object Index, [MarshalAs(UnmanagedType.Interface)] [In] ButtonMenu ppButtonMenu);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        void Remove([MarshalAs(UnmanagedType.Struct)] [In] ref object Index);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        void Clear();

        /// <summary>
        /// Each argument is optional; when omitted, C# passes a missing value by reference and
        /// leaves its handling to the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.Interface)]
        ButtonMenu Add([MarshalAs(UnmanagedType.Struct)] [In] [Optional] ref object Index, [MarshalAs(UnmanagedType.Struct)] [In] [Optional] ref object Key, [MarshalAs(UnmanagedType.Struct)] [In] [Optional] ref object Text);

        /// <summary>
        /// Dispatch id -4 marks the enumerator, and the custom marshaler turns its IEnumVARIANT
        /// into an IEnumerator for foreach.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        System.Collections.IEnumerator GetEnumerator();
    }
}
