/*
 * Declares a dispatch-only COM interface with nine members, numbered DispId 1 to 9. Its
 * FindMenuPopupAsked takes five by-reference arguments and lacks the Docked and CanRefresh flags
 * of the other interfaces with that member name. NewFind, Refresh, CollapseAll and ExpandAll each
 * carry a sGuid BSTR by reference. HistorySearch takes an int by value, and FindSelectInCode
 * passes a grid object as an IDispatch reference.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Permissions;
using System.Runtime.Versioning;
using GridEX20;

namespace GarveRix
{
	/// <summary>
	/// InterfaceIsIDispatch means callers reach members only by DispId, so the identifiers, not the
	/// method order, must match the type library.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[Guid("6C2617E0-3E77-4952-8030-0FEF26C77606")]
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface __DocCrossRefs
	{
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1)]
		void FindMenuPopupAsked([In][Out] ref jgexHitTestConstants iHitTest, [In][Out] ref bool GroupByBoxVisible, [In][Out] ref int RowCount, [In][Out] ref bool IsRowSelected, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);

		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(2)]
		void FindNewAsked();

		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(3)]
		void FindSelectInCode([In][Out][MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);

		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType = MethodCodeType.Runtime)]
		void NewFind([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sGuid);

		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(5)]
		void Refresh([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sGuid);

		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(6)]
		void CollapseAll([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sGuid);

		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(7)]
		void ExpandAll([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sGuid);

		[DispId(8)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType = MethodCodeType.Runtime)]
		void ClearAll();

		[DispId(9)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType = MethodCodeType.Runtime)]
		void HistorySearch([In] int FindID);
	}
}
