/*
 * Describes the event interface of a print preview object, called only through IDispatch, with six
 * notifications identified by dispatch ids 1 to 6. It also declares one delegate per notification
 * with a matching signature. PreserveSig on each method keeps the call signature as written, with
 * no HRESULT turned into an exception. ComVisible(false) keeps the delegates out of the exported
 * type library.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace GridEX20
{
    [Guid("66AFCD9B-5FD2-4D4F-862B-0700EC556D38")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface __GEXPreview
    {
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void OnCloseClick();

        /// <summary>
        /// OnPrintClick is the only notification that carries an argument, a JSRetBoolean interface
        /// passed in. Its delegate declares the same parameter with the same marshalling.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void OnPrintClick([In][MarshalAs(UnmanagedType.Interface)] JSRetBoolean UsePrintSetupDlg);

        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void BeforePaginating();

        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void AfterPaginating();

        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(5)]
        void ZoomChanged();

        [DispId(6)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        void PageChanged();
    }

    [ComVisible(false)]
    public delegate void __GEXPreview_AfterPaginatingEventHandler();

    [ComVisible(false)]
    public delegate void __GEXPreview_BeforePaginatingEventHandler();

    [ComVisible(false)]
    public delegate void __GEXPreview_OnCloseClickEventHandler();

    [ComVisible(false)]
    public delegate void __GEXPreview_OnPrintClickEventHandler([In][MarshalAs(UnmanagedType.Interface)] JSRetBoolean UsePrintSetupDlg);

    [ComVisible(false)]
    public delegate void __GEXPreview_PageChangedEventHandler();

    [ComVisible(false)]
    public delegate void __GEXPreview_ZoomChangedEventHandler();
}
