/*
 * Exposes the COM collection of grid images to .NET. Add takes an OLE StdPicture from stdole and
 * returns a JSGridImage, Remove and Clear shrink the collection, and foreach walks it through the
 * COM enumerator.
 */
using stdole;
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComImport, Guid("8E1B5868-02F4-4100-8569-E26FBD78DAD5"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface _JSGridImages : IEnumerable
    {
        /// <summary>
        /// Picture crosses as a COM interface pointer, so the caller must supply an OLE StdPicture
        /// object rather than a System.Drawing image.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809355)]
        [return: MarshalAs(UnmanagedType.Interface)]
        JSGridImage Add([In, MarshalAs(UnmanagedType.Interface)] StdPicture Picture);
        /// <summary>
        /// The index here is a plain short, unlike the VARIANT-indexed Remove of the format
        /// collections.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809356)]
        void Remove([In] short Index);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(-4), TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809360)]
        void Clear();
    }
}
