/*
 * Declares a managed wrapper for a COM collection of EnvDTE `ProjectItem` objects with add,
 * remove, lookup, clear and count members. It also implements `IEnumerable`, so managed code can
 * use `foreach` on it. Keys and indexes are VARIANTs, so their accepted types are set by the COM
 * object, to which every member forwards.
 */
namespace SolvaRen {
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;
    using System.Collections;
    using EnvDTE;

    [ComImport()]
    [Guid("91BC2F55-2463-45A5-A39C-86B6F0811928")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class COpenDocumentsClass : _COpenDocuments, COpenDocuments, IEnumerable {

        /// <summary>
        /// `Key` is an optional VARIANT. `Item` is marshaled as a COM interface pointer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809360)]
        public virtual extern void Add([MarshalAs(UnmanagedType.Interface)] ref ProjectItem Item, [Optional] [MarshalAs(UnmanagedType.Struct)] ref object Key);

        /// <summary>
        /// `Index` is a VARIANT, so the same parameter can carry whatever key types the COM side
        /// accepts; `Item` below takes the same kind.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809361)]
        public virtual extern void Remove([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Index);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809362)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern ProjectItem Item([In] [Out] [MarshalAs(UnmanagedType.Struct)] ref object Index);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809363)]
        public virtual extern void Clear();

        /// <summary>
        /// `Count` is a read-only property whose getter alone is marked `InternalCall`.
        /// </summary>
        [DispId(1610809359)]
        public virtual extern int Count { [MethodImpl(MethodImplOptions.InternalCall)] get; }

        /// <summary>
        /// Dispatch ID -4 is COM's new-enumerator ID. The custom marshaler wraps the returned
        /// `IEnumVARIANT` as a managed `IEnumerator`, which is what lets `foreach` work.
        /// </summary>
        [DispId(-4)]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=1.0.3300.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// `OperationName` is an optional BSTR passed by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809364)]
        public virtual extern void Show([Optional] [DefaultParameterValue("")] [MarshalAs(UnmanagedType.BStr)] ref string OperationName);
    }
}
