/*
 * Declares a second COM interface with the same members and dispatch IDs as DocExtFind___v0 but a
 * different interface ID. A cast of a COM object to this type succeeds only when that object
 * answers QueryInterface for this ID. Member calls are forwarded by vtable slot in declaration
 * order or by dispatch ID. Any [In][Out] ref argument may hold a different value when the call
 * returns.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace AldeMex;

[ComImport]
[TypeLibType(TypeLibTypeFlags.FHidden)]
[Guid("086471E0-BF62-4579-A12E-A0492E278E2B")]
public interface DocExtFind___v1
{
	/// <summary>
	/// Reserves vtable slots under the runtime's gap convention rather than naming a callable
	/// method. Every later member's slot depends on it staying first and unchanged.
	/// </summary>
	[SpecialName]
	void _VtblGap7_469();

	/// <summary>
	/// A single dispatch ID covers both accessors, and the setter only sends its value in.
	/// </summary>
	[DispId(1745027075)]
	bool IsReplace
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027075)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027075)]
		[param: In]
		set;
	}

	[DispId(1745027074)]
	EnvDTE.Project InitialProject
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027074)]
		[return: MarshalAs(UnmanagedType.Interface)]
		get;
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027074)]
		[param: In]
		[param: MarshalAs(UnmanagedType.Interface)]
		set;
	}

	/// <summary>
	/// Omitting the argument sends 1. Whatever the callee writes back replaces the caller's
	/// variable.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809348)]
	void GetPaneNo([In][Out][Optional][DefaultParameterValue((short)1)] ref short PaneNo);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809349)]
	void ChangeGroupByBoxVisible();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809350)]
	void GroupByThisColumn([In][Out] ref short ColIndex);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809351)]
	bool IsGridRecordSelected();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809352)]
	bool GetHighlightState();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809353)]
	void SetHighlightState([In][Out] ref bool bState);

	/// <summary>
	/// The layout name goes out as a BSTR. When EmptyGrid is omitted, true is passed, and both
	/// values may be changed on return.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809354)]
	void LoadLayout([In][Out][MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [In][Out][Optional][DefaultParameterValue(true)] ref bool EmptyGrid);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809356)]
	void PrintPreview([In][Out][MarshalAs(UnmanagedType.BStr)] ref string Title, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string Header);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809357)]
	void RefetchGridEx();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809358)]
	void RemoveGroup([In][Out] ref short GroupIndex);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809359)]
	void Resize();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809360)]
	void SaveLayout();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809361)]
	void OpenAll();

	/// <summary>
	/// The wildcard option is a short, not a bool. The int return value is separate from any
	/// changes made to the two by-ref arguments.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809362)]
	int SelectInCode([In][Out][MarshalAs(UnmanagedType.BStr)] ref string SearchedWord, [In][Out] ref short iUseWildCards);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809363)]
	void Grid_GroupBy([In][Out] ref short PaneNo);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809364)]
	void GridSetGroupExpandedState([In][Out] ref bool ExpandedState);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809365)]
	void Grid_ShowFields();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809366)]
	void Grid_Sort();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809383)]
	[return: MarshalAs(UnmanagedType.BStr)]
	string GetGridVisibleColumns();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809384)]
	void ResizeGridOnRefresh();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809385)]
	void FocusOnEditBox();

	[DispId(1745027073)]
	object HistoryCombo
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027073)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		get;
	}

	/// <summary>
	/// The grid comes back as an untyped IDispatch object and has no setter here, so callers can
	/// read it but not replace it.
	/// </summary>
	[DispId(1745027072)]
	object Grid
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027072)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		get;
	}

	/// <summary>
	/// Because the return is marshaled as a VARIANT, callers receive a boxed value or null rather
	/// than a typed result.
	/// </summary>
	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809403)]
	[return: MarshalAs(UnmanagedType.Struct)]
	object SetHistoryComboEnabled([In][Out] ref bool Enabled);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809404)]
	void SetToolbarSkin([In][Out] ref bool isVS11);

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809422)]
	void UpdateGridVisuals();

	[MethodImpl(MethodImplOptions.InternalCall)]
	[DispId(1610809423)]
	void UpdateCommandbarVisuals();
}
