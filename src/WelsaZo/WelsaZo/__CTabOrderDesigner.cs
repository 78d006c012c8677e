/*
 * Declares a dispatch-only COM interface of three calls bound by DispIds 1 to 3, and one delegate
 * per call with the same parameter list for .NET handlers. Ref parameters are in and out, so
 * values a receiver writes back reach the caller.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Forms;

namespace WelsaZo
{
    [ComImport()]
    [Guid("0871E8E8-5024-4034-9ACB-57324E081B08")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __CTabOrderDesigner
    {
        /// <summary>
        /// The name travels as a BSTR both ways.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(1)]
        void SelectControl(
            [In, Out] [MarshalAs(UnmanagedType.BStr)]
            ref string Name);

        /// <summary>
        /// Both flags are passed by reference and may come back changed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(2)]
        void ReloadControls(
            [In, Out]
            ref bool OnlyWithTabStop,
            [In, Out]
            ref bool ShowLabels);

        [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        [DispId(3)]
        void ApplyOrder();
    }

    /// <summary>
    /// ComVisible(false) keeps these delegates out of the COM type view.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CTabOrderDesigner_SelectControlEventHandler(
        [In, Out] [MarshalAs(UnmanagedType.BStr)]
        ref string Name);

    [ComVisible(false)]
    public delegate void __CTabOrderDesigner_ReloadControlsEventHandler(
        [In, Out]
        ref bool OnlyWithTabStop,
        [In, Out]
        ref bool ShowLabels);

    [ComVisible(false)]
    public delegate void __CTabOrderDesigner_ApplyOrderEventHandler();
}
