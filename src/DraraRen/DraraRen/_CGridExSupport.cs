/*
 * Declares the dispatch interface through which managed code drives a COM grid-helper object. Init
 * hands it an application settings object. Every other member receives the grid itself as a
 * late-bound IDispatch reference, plus optional tab, column or group numbers.
 */
namespace DraraRen
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid must match the interface ID the COM class registers, and FDual allows calls either
    /// through the vtable or through IDispatch by DispId.
    /// </summary>
    [Guid("7D4D6B97-F363-43D7-BF61-931A04F6C44D")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface _CGridExSupport
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(0x60010000)]
        void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettingsObject);
        [DispId(0x60010001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ShowFields([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime), DispId(0x60010002)]
        void ShowFieldsForExtendedFind([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In, Out] ref bool IsReplace);
        [DispId(0x60010003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void GroupBy([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In, Out] ref short iTab);
        [DispId(0x60010004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Sort([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX);
        [DispId(0x60010005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void GroupByThisColumn([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In, Out] ref short ColIndex, [In, Out, Optional, DefaultParameterValue(true)] ref bool HideCol);
        [DispId(0x60010006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void RemoveGroup([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grdX, [In, Out] ref short GroupIndex, [In, Out, Optional, DefaultParameterValue(true)] ref bool ShowCol);
    }
}
