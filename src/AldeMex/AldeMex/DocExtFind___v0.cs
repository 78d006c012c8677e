/*
 * Declares a COM interface that the runtime binds to an unmanaged object with the interface ID
 * given here. Casting a COM object to this type and calling a member forwards the call to that
 * object, either by vtable slot in declaration order or by dispatch ID. Nothing in managed code
 * implements these members. Arguments marked [In][Out] ref are marshaled both ways, so the callee
 * may overwrite the caller's variable.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace AldeMex;

[ComImport]
[TypeLibType(TypeLibTypeFlags.FHidden)]
[Guid("1D9D9D24-7D9B-4957-897E-6786B95EA23F")]
public interface DocExtFind___v0
{
	/// <summary>
	/// The runtime's vtable-gap naming convention makes this member uncallable. It only reserves
	/// slots so that the members below land on the right vtable entries. Deleting it or reordering
	/// any member would send calls to the wrong slots.
	/// </summary>
	[SpecialName]
	void _VtblGap7_469();

	/// <summary>
	/// The getter and setter share one dispatch ID, as COM property accessors do, and the setter
	/// takes its value inbound only.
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

	/// <summary>
	/// Passed as a raw COM interface pointer to an EnvDTE project rather than wrapped in a VARIANT.
	/// </summary>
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
	/// The pane number goes in and may come back changed; a caller that leaves it out passes 1.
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
	/// The int result comes back directly. The search text and the wildcard flag, which is a short
	/// rather than a bool, may both be rewritten by the callee.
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

	/// <summary>
	/// Read-only and typed as object because the value arrives as an IDispatch pointer, so its
	/// members are reached only by late binding or by casting to a known interface.
	/// </summary>
	[DispId(1745027073)]
	object HistoryCombo
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027073)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		get;
	}

	[DispId(1745027072)]
	object Grid
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1745027072)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		get;
	}

	/// <summary>
	/// The result is marshaled as a VARIANT, so the managed value can be any boxed type or null.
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
