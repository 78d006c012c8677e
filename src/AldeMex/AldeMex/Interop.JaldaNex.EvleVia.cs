/*
 * Declares COM interop types for a find component hosted outside .NET. _DocExtFind is a dual
 * interface whose methods managed code calls on the COM object. __CExtFind and __DocExtFind are
 * IDispatch-only interfaces whose members are matched by DispId. Each delegate below copies the
 * parameter list of one of their methods, so managed handlers can take the same arguments. Nothing
 * here holds state; every call goes to the COM object.
 */
using System;
using System.Runtime.InteropServices;

namespace AldeMex
{
    /// <summary>
    /// The Guid must match the interface identifier in the component's type library, or the cast
    /// from the COM object fails. Each DispId is the number used when calling through IDispatch, so
    /// changing one sends the call to a different member.
    /// </summary>
    [ComImport]
	[Guid("2A15544B-AAFF-48E5-B520-DE4C54A8FC94")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _DocExtFind
	{
		/// <summary>
		/// Optional together with DefaultParameterValue lets COM-aware callers omit PaneNo, in
		/// which case 1 is passed. Because it is ref, the component can write a pane number back
		/// into the caller's variable.
		/// </summary>
		[DispId(1610809348)]
		void GetPaneNo([Optional, DefaultParameterValue((short)1), In, Out] ref short PaneNo);
		[DispId(1610809349)]
		void ChangeGroupByBoxVisible();
		[DispId(1610809350)]
		void GroupByThisColumn([In, Out] ref short ColIndex);
		[DispId(1610809351)]
		bool IsGridRecordSelected();
		[DispId(1610809352)]
		bool GetHighlightState();
		[DispId(1610809353)]
		void SetHighlightState([In, Out] ref bool bState);
		[DispId(1610809354)]
		void LoadLayout([In, Out, MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [Optional, DefaultParameterValue(true), In, Out] ref bool EmptyGrid);
		[DispId(1610809356)]
		void PrintPreview([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Title, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Header);
		[DispId(1610809357)]
		void RefetchGridEx();
		[DispId(1610809358)]
		void RemoveGroup([In, Out] ref short GroupIndex);
		[DispId(1610809359)]
		void Resize();
		[DispId(1610809360)]
		void SaveLayout();
		[DispId(1610809361)]
		void OpenAll();
		[DispId(1610809362)]
		int SelectInCode([In, Out, MarshalAs(UnmanagedType.BStr)] ref string SearchedWord, [In, Out] ref short iUseWildCards);
		[DispId(1610809363)]
		void Grid_GroupBy([In, Out] ref short PaneNo);
		[DispId(1610809364)]
		void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
		[DispId(1610809365)]
		void Grid_ShowFields();
		[DispId(1610809366)]
		void Grid_Sort();
		/// <summary>
		/// The BSTR return value is converted to a managed string.
		/// </summary>
		[DispId(1610809383)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetGridVisibleColumns();
		[DispId(1610809384)]
		void ResizeGridOnRefresh();
		[DispId(1610809385)]
		void FocusOnEditBox();
		/// <summary>
		/// UnmanagedType.Struct marshals the VARIANT return value as an object, so callers must
		/// check its runtime type before use.
		/// </summary>
		[DispId(1610809403)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object SetHistoryComboEnabled([In, Out] ref bool Enabled);
		[DispId(1610809404)]
		void SetToolbarSkin([In, Out] ref bool isVS11);
		[DispId(1610809422)]
		void UpdateGridVisuals();
		[DispId(1610809423)]
		void UpdateCommandbarVisuals();
	}

    /// <summary>
    /// InterfaceIsIDispatch makes every call go through IDispatch::Invoke with the DispIds 1 to 3
    /// below. Method order plays no part in dispatch here.
    /// </summary>
    [ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[Guid("37F75051-24B7-4239-8D88-A747E4DF4494")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface __CExtFind
	{
		/// <summary>
		/// Every argument is in/out, so a receiver can change values such as RowCount or
		/// CanRefresh, and the caller sees the changed values after the call.
		/// </summary>
		[PreserveSig]
		[DispId(1)]
		void FindMenuPopupAsked([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref short ActivePane, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
		[PreserveSig]
		[DispId(2)]
		void SelectInCode([In, Out] ref int Line);
		[PreserveSig]
		[DispId(3)]
		void OperationCompleted();
	}

    /// <summary>
    /// ComVisible(false) keeps these delegates out of COM registration. They are used only from
    /// managed code.
    /// </summary>
    [ComVisible(false)]
	public delegate void __CExtFind_FindMenuPopupAskedEventHandler([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref short ActivePane, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);

    [ComVisible(false)]
	public delegate void __CExtFind_SelectInCodeEventHandler([In, Out] ref int Line);

    [ComVisible(false)]
	public delegate void __CExtFind_OperationCompletedEventHandler();

    /// <summary>
    /// Members are numbered consecutively from 1 to 12, and each DispId pairs with the
    /// __DocExtFind_ delegate of the same name.
    /// </summary>
    [ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[Guid("48DCF53B-7138-4897-BBC0-665E4E91A794")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface __DocExtFind
	{
		[PreserveSig]
		[DispId(1)]
		void FindMenuPopupAsked([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
		[PreserveSig]
		[DispId(2)]
		void FindNewAsked();
		[PreserveSig]
		[DispId(3)]
		void FindSelectInCode([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
		[PreserveSig]
		[DispId(4)]
		void NewFind();
		[PreserveSig]
		[DispId(5)]
		void Refresh();
		[PreserveSig]
		[DispId(6)]
		void CollapseAll();
		[PreserveSig]
		[DispId(7)]
		void ExpandAll();
		/// <summary>
		/// Only iPane is in/out. FindID is in-only, so changes made to it are not returned to the
		/// caller.
		/// </summary>
		[PreserveSig]
		[DispId(8)]
		void HistorySearch([In, Out] ref short iPane, [In] short FindID);
		[PreserveSig]
		[DispId(9)]
		void HistoryReplace([In, Out] ref short iPane, [In] short FindID);
		[PreserveSig]
		[DispId(10)]
		void ClearAll();
		[PreserveSig]
		[DispId(11)]
		void FindText([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sText);
		[PreserveSig]
		[DispId(12)]
		void Highlight([In, Out] ref bool bState);
	}

    /// <summary>
    /// This parameter list must stay identical to __DocExtFind.FindMenuPopupAsked so that a handler
    /// receives the same arguments in the same order.
    /// </summary>
    [ComVisible(false)]
	public delegate void __DocExtFind_FindMenuPopupAskedEventHandler([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);

    [ComVisible(false)]
	public delegate void __DocExtFind_FindNewAskedEventHandler();

    [ComVisible(false)]
	public delegate void __DocExtFind_FindSelectInCodeEventHandler([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);

    [ComVisible(false)]
	public delegate void __DocExtFind_NewFindEventHandler();

    [ComVisible(false)]
	public delegate void __DocExtFind_RefreshEventHandler();

    [ComVisible(false)]
	public delegate void __DocExtFind_CollapseAllEventHandler();

    [ComVisible(false)]
	public delegate void __DocExtFind_ExpandAllEventHandler();

    [ComVisible(false)]
	public delegate void __DocExtFind_HistorySearchEventHandler([In, Out] ref short iPane, [In] short FindID);

    [ComVisible(false)]
	public delegate void __DocExtFind_HistoryReplaceEventHandler([In, Out] ref short iPane, [In] short FindID);

    [ComVisible(false)]
	public delegate void __DocExtFind_ClearAllEventHandler();

    /// <summary>
    /// sText is a by-reference BSTR, so a handler can replace the text seen by the caller.
    /// </summary>
    [ComVisible(false)]
	public delegate void __DocExtFind_FindTextEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sText);

    [ComVisible(false)]
	public delegate void __DocExtFind_HighlightEventHandler([In, Out] ref bool bState);
}
