/*
 * Wraps a COM class whose one method takes a grid object and a title string.
 */
namespace SolvaRen {
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [ComImport()]
    [Guid("A8C66BBC-2691-4BF1-86A7-8E895137B36D")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    public class CGridExPPreviewClass : _CGridExPPreview, CGridExPPreview {

        /// <summary>
        /// The grid is marshaled as an `IDispatch` and the title as a BSTR, both by reference, so
        /// either may be replaced by the COM side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        public virtual extern void RunPrintPreview([In] [Out] [MarshalAs(UnmanagedType.IDispatch)] ref object GridExObject, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string Title);
    }
}
