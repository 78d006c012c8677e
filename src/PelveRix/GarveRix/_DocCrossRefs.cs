/*
 * Declares a COM interface for operations on a grid: grouping, sorting, field display, layout
 * loading and saving, print preview and refetching. Several members return their result through a
 * by-reference BSTR instead of a return value. Only IsGridRecordSelected and GetGridVisibleColumns
 * return a value directly. The GUID and dispatch identifiers tie each member to the COM type
 * library, so renaming a method in C# does not change how late-bound callers reach it.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Permissions;
using System.Runtime.Versioning;

namespace GarveRix
{
	/// <summary>
	/// FDual allows both vtable and IDispatch binding. FNonExtensible means callers cannot add
	/// members at run time through IDispatch.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[Guid("CCD34F28-CCBB-4CB4-B4BB-D30DDF6B3C6E")]
	[ComImport]
	public interface _DocCrossRefs
	{
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809369)]
		void ChangeGroupByBoxVisible();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809370)]
		void GetPaneKind([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sGuid);

		[DispId(1610809371)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void GridSetGroupExpandedState([In][Out] ref bool ExpandedState);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809372)]
		void GroupByThisColumn([In][Out] ref short ColIndex);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809373)]
		bool IsGridRecordSelected();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809374)]
		void LoadLayout([In][Out][MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [Optional][In][Out] [DefaultParameterValue(false)] ref bool EmptyGrid);

		[DispId(1610809375)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void PrintPreview([In][Out][MarshalAs(UnmanagedType.BStr)] ref string Title, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string Header);

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809376)]
		void RefetchGridEx();

		[DispId(1610809377)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void RemoveGroup([In][Out] ref short GroupIndex);

		[DispId(1610809378)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void Resize();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809379)]
		void SaveLayout();

		[DispId(1610809380)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void SelectInCode([In][Out][MarshalAs(UnmanagedType.BStr)] ref string SearchedWord, [In][Out] ref OutputType otX);

		[DispId(1610809381)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void Grid_GroupBy();

		[DispId(1610809382)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void Grid_ShowFields();

		[DispId(1610809383)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void Grid_Sort();

		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1610809393)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetGridVisibleColumns();
	}
}
