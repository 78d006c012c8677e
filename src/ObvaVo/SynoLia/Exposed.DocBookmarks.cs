/*
 * Declares the COM contract for a bookmarks control: an IDispatch-only event interface through
 * which the control raises nine notifications, a separate interface of methods that .NET code
 * calls on the control, and delegates that mirror each event's signature. An event sink
 * implementing __DocBookmarks receives calls by DispId and can forward them to handlers of the
 * matching delegate types. Names, DispIds and parameter marshaling must stay in step with the
 * component's type library, because COM binds by these values and not by .NET names.
 */
using System.Runtime.InteropServices;
using GridEX20;

namespace SynoLia
	{
		/// <summary>
		/// The generated __DocBookmarks interface exposed by the dispids holding events
		/// </summary>
		[ComImport]
		[Guid("151A1813-E121-4733-A777-A4925F402C88")]
		[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
		[TypeLibType((short)4240)]
		public interface __DocBookmarks
		{
			  /// <summary>
			  /// Every parameter is [In, Out] by ref, so a handler can read the hit-test state and
			  /// write back new values, such as GroupByBoxVisible or HitExtraInfo, which the
			  /// raising component then sees; the string crosses as a BSTR.
			  /// </summary>
			  [PreserveSig, DispId(1)]
			  void FindMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
			  [PreserveSig, DispId(2)]
			  void FindNewAsked();
			  /// <summary>
			  /// GridExControl arrives as an IDispatch reference, so its members can only be
			  /// reached late-bound unless it is cast to a typed interface.
			  /// </summary>
			  [PreserveSig, DispId(3)]
			  void FindSelectInCode([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
			  [PreserveSig, DispId(4)]
			  void NewFindBmk();
			  [PreserveSig, DispId(5)]
			  void Refresh();
			  [PreserveSig, DispId(6)]
			  void CollapseAll();
			  [PreserveSig, DispId(7)]
			  void ExpandAll();
			  /// <summary>
			  /// bState is by ref, so a handler's change to it is returned to the component.
			  /// </summary>
			  [PreserveSig, DispId(8)]
			  void Highlight([In, Out] ref bool bState);
			  [PreserveSig, DispId(9)]
			  void ClearAll();
		}

	/// <summary>
	/// Declaration of the generated DocBookmarks extended OCX interface
	/// </summary>
	[Guid("6FAA0755-33D4-4870-8F2D-34D9A8AE0E6E")]
	[ComImport]
	[TypeLibType((short)4304)]
	public interface _DocBookmarks
		{
		  /// <summary>
		  /// This interface has no InterfaceType attribute, so the runtime treats it as dual:
		  /// early-bound calls use declaration order for vtable slots, and reordering or inserting
		  /// members breaks those calls even when every DispId is still correct.
		  /// </summary>
		  [DispId(1610809344)]
		  bool GetHighlightState();
		  [DispId(1610809345)]
		  void SetHighlightState([In, Out] ref bool bState);
		  [DispId(1610809346)]
		  void ChangeGroupByBoxVisible();
		  [DispId(1610809347)]
		  void GroupByThisColumn([In, Out] ref short ColIndex);
		  [DispId(1610809348)]
		  bool IsGridRecordSelected();
		  [DispId(1610809349)]
		  void GridSetGroupExpandedState([In, Out] ref bool ExpandedState);
		  /// <summary>
		  /// EmptyGrid is declared optional with a default of true, so it is true whenever the
		  /// caller omits it.
		  /// </summary>
		  [DispId(1610809350)]
		  void LoadLayout([In, Out, MarshalAs(UnmanagedType.BStr)] ref string LayoutName, [Optional, DefaultParameterValue(true), In, Out] ref bool EmptyGrid);
		  [DispId(1610809351)]
		  void PrintPreview([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Title, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Header);
		  [DispId(1610809352)]
		  void RefetchGridEx();
		  [DispId(1610809353)]
		  void RemoveGroup([In, Out] ref short GroupIndex);
		  [DispId(1610809354)]
		  void Resize();
		  [DispId(1610809355)]
		  void SaveLayout();
		  /// <summary>
		  /// The int result is returned directly rather than through a ref parameter, unlike most
		  /// setters here.
		  /// </summary>
		  [DispId(1610809356)]
		  int SelectInCode();
		  [DispId(1610809357)]
		  void Grid_GroupBy();
		  [DispId(1610809358)]
		  void Grid_ShowFields();
		  [DispId(1610809359)]
		  void Grid_Sort();
		  /// <summary>
		  /// DispIds are not contiguous from here on; each value must match the component exactly,
		  /// so they must not be renumbered to fill the gaps.
		  /// </summary>
		  [DispId(1610809372)]
		  [return: MarshalAs(UnmanagedType.BStr)]
		  string GetGridVisibleColumns();
		  [DispId(1610809385)]
		  void SetToolbarSkin([In, Out] ref bool isVS11);
		  [DispId(1610809399)]
		  void UpdateGridVisuals();
		  [DispId(1610809400)]
		  void UpdateCommandbarVisuals();
		}

		/// <summary>
		/// Public delegates for the __DocBookmarks event callbacks
		/// </summary> 
		[ComVisible(false)]
		public delegate void __DocBookmarks_FindMenuPopupAskedEventHandler([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
		/// <summary>
		/// Each delegate repeats its event's parameters, including ref and marshaling attributes,
		/// so values written by a handler can flow back through the sink; ComVisible(false) keeps
		/// them out of what COM sees.
		/// </summary>
		[ComVisible(false)]
		public delegate void __DocBookmarks_FindNewAskedEventHandler();
		[ComVisible(false)]
		public delegate void __DocBookmarks_FindSelectInCodeEventHandler([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
		[ComVisible(false)]
		public delegate void __DocBookmarks_NewFindBmkEventHandler();
		[ComVisible(false)]
		public delegate void __DocBookmarks_RefreshEventHandler();
		[ComVisible(false)]
		public delegate void __DocBookmarks_CollapseAllEventHandler();
		[ComVisible(false)]
		public delegate void __DocBookmarks_ExpandAllEventHandler();
		[ComVisible(false)]
		public delegate void __DocBookmarks_HighlightEventHandler([In, Out] ref bool bState);
		[ComVisible(false)]
		public delegate void __DocBookmarks_ClearAllEventHandler();
}
