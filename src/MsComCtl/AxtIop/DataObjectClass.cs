/*
 * Declares two COM-imported classes whose extern members have no managed body. The runtime
 * forwards each call to the COM object, so all behavior and errors come from the COM side. The
 * first class holds data as VARIANT values selected by a short format code. The second holds file
 * name strings addressed by a VARIANT index.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace MsComCtl.AxtIop
{
    /// <summary>
    /// Creating this class with new asks COM for the object registered under this GUID.
    /// ClassInterfaceType.None means callers reach it only through the listed interfaces.
    /// </summary>
    [Guid("2334D2B2-713E-11CF-8AE5-00AA00C00905")]
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    public class DataObjectClass : IVBDataObject, DataObject
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        public virtual extern void Clear();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetData([In] short sFormat);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern bool GetFormat([In] short sFormat);

        /// <summary>
        /// Both arguments are optional VARIANTs; an omitted one is passed as a missing value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern void SetData([Optional] [MarshalAs(UnmanagedType.Struct)] [In] object vValue, [Optional] [MarshalAs(UnmanagedType.Struct)] [In] object vFormat);
    }

    [ClassInterface(ClassInterfaceType.None)]
    [Guid("2334D2B4-713E-11CF-8AE5-00AA00C00905")]
    [ComImport]
    public class DataObjectFilesClass : IVBDataObjectFiles, DataObjectFiles, System.Collections.IEnumerable
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        public virtual extern void Add([MarshalAs(UnmanagedType.BStr)] [In] string bstrFilename, [MarshalAs(UnmanagedType.Struct)] [In] [Optional] object vIndex);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        public virtual extern void Clear();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        public virtual extern void Remove([MarshalAs(UnmanagedType.Struct)] [In] object vIndex);

        /// <summary>
        /// Dispatch id -4 is the standard enumerator member. The custom marshaler wraps the
        /// returned IEnumVARIANT as an IEnumerator, so foreach works over the file names.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [TypeLibFunc(TypeLibFuncFlags.FHidden)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
    }
}
