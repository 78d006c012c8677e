/*
 * Declares the COM interop interfaces for the panel, progress bar, slider, tab, toolbar and node
 * types. The dual dispatchable interfaces list the members that are called, each pinned to a
 * DispId, and property puts appear as let_ methods taking a VARIANT, an IPictureDisp or an
 * IDispatch. IPanels and ITabs add Add, Item, Remove and Clear, plus a DISPID_NEWENUM enumerator
 * that foreach uses through a custom marshaler. The CoClass-marked interfaces let new create each
 * class. The *_Event interfaces they inherit declare no events, so those variables offer nothing
 * to subscribe to.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.CustomMarshalers;
using stdole;

namespace MsComCtl.EvleVia
{
	// The interfaces named by this half's classes that no file declares, written as the interop
	// declares them, with the members the classes implement. A coclass interface carries the Guid of its
	// default interface; a missing interface's Guid follows the numbering of its neighbours in this
	// library (interface, events, class).

	[ComImport]
	[Guid("8E3867AA-8586-11D1-B16A-00C0F0283628")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface IPanel
	{
		/// <summary>
		/// let_ is the by-value property put. The tag is marshaled as a VARIANT, so any value a
		/// VARIANT can hold passes through.
		/// </summary>
		[DispId(14)]
		void let_Tag([In] [MarshalAs(UnmanagedType.Struct)] object pvTag);

		/// <summary>
		/// The picture goes over as an IPictureDisp interface pointer. ComAliasName only records
		/// the COM type name.
		/// </summary>
		[DispId(9)]
		void let_Picture([In] [MarshalAs(UnmanagedType.Interface)] [ComAliasName("stdole.IPictureDisp")] IPictureDisp ppPicture);
	}

	[ComImport]
	[Guid("8E3867AA-8586-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(PanelClass))]
	public interface Panel : IPanel
	{
	}

	[ComImport]
	[Guid("8E3867A4-8586-11D1-B16A-00C0F0283628")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface IPanels : IEnumerable
	{
		/// <summary>
		/// All five arguments are optional by-ref VARIANTs. For COM interfaces, C# lets callers
		/// omit both the arguments and the ref keyword, and it passes Type.Missing in their place.
		/// </summary>
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Panel Add([In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object Index, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object Key, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object Text, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object Style, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object Picture);

		[DispId(3)]
		void Clear();

		/// <summary>
		/// get_Item and set_Item share DispId 4 because a property's get and put use one id and
		/// differ only in the invoke kind.
		/// </summary>
		[DispId(4)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Panel get_Item([In] [MarshalAs(UnmanagedType.Struct)] ref object Index);

		/// <summary>
		/// This is the put half of Item. Index is by ref here too, as in get_Item.
		/// </summary>
		[DispId(4)]
		void set_Item([In] [MarshalAs(UnmanagedType.Struct)] ref object Index, [In] [MarshalAs(UnmanagedType.Interface)] Panel ppPanel);

		[DispId(5)]
		void Remove([In] [MarshalAs(UnmanagedType.Struct)] ref object Index);

		/// <summary>
		/// DispId -4 asks the collection for its IEnumVARIANT, which
		/// EnumeratorToEnumVariantMarshaler wraps as an IEnumerator. new hides
		/// IEnumerable.GetEnumerator so that foreach over IPanels calls this method.
		/// </summary>
		[DispId(-4)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef = typeof(EnumeratorToEnumVariantMarshaler))]
		new IEnumerator GetEnumerator();
	}

	[ComImport]
	[Guid("8E3867A4-8586-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(PanelsClass))]
	public interface Panels : IPanels
	{
	}

	[ComImport]
	[Guid("35053A20-8589-11D1-B16A-00C0F0283628")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface IProgressBar
	{
		[DispId(4)]
		void let_MouseIcon([In] [MarshalAs(UnmanagedType.Interface)] [ComAliasName("stdole.IPictureDisp")] IPictureDisp ppPictureDisp);

		/// <summary>
		/// OLEDrag is 1552 here and also in ISlider and IToolbar. DispIds are per interface, so
		/// these do not collide.
		/// </summary>
		[DispId(1552)]
		void OLEDrag();

		/// <summary>
		/// -552 is the standard OLE DISPID for AboutBox. FHidden keeps the method out of type
		/// browsers.
		/// </summary>
		[DispId(-552)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void AboutBox();

		/// <summary>
		/// -550 is the standard DISPID for Refresh, which is why the same id recurs in ISlider and
		/// IToolbar.
		/// </summary>
		[DispId(-550)]
		void Refresh();
	}

	/// <summary>
	/// The progress bar's events as .NET events; ProgressBarClass declares none.
	/// </summary>
	[ComVisible(false)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface IProgressBarEvents_Event
	{
	}

	/// <summary>
	/// ProgressBar joins IProgressBar with an events interface that declares nothing, so it offers
	/// no events to subscribe to.
	/// </summary>
	[ComImport]
	[Guid("35053A20-8589-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(ProgressBarClass))]
	public interface ProgressBar : IProgressBar, IProgressBarEvents_Event
	{
	}

	[ComImport]
	[Guid("F08DF952-8592-11D1-B16A-00C0F0283628")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface ISlider
	{
		[DispId(12)]
		void let_MouseIcon([In] [MarshalAs(UnmanagedType.Interface)] [ComAliasName("stdole.IPictureDisp")] IPictureDisp ppMouseIcon);

		[DispId(-550)]
		void Refresh();

		/// <summary>
		/// Ids in ISlider do not follow declaration order, so each new member needs its own DispId
		/// from the COM side.
		/// </summary>
		[DispId(14)]
		void ClearSel();

		/// <summary>
		/// -551 is the standard OLE DISPID for DoClick.
		/// </summary>
		[DispId(-551)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void DoClick();

		[DispId(1552)]
		void OLEDrag();

		[DispId(-552)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void AboutBox();
	}

	/// <summary>
	/// The slider's events as .NET events; SliderClass declares none.
	/// </summary>
	[ComVisible(false)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface ISliderEvents_Event
	{
	}

	[ComImport]
	[Guid("F08DF952-8592-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(SliderClass))]
	public interface Slider : ISlider, ISliderEvents_Event
	{
	}

	/// <summary>
	/// The status bar's events as .NET events; StatusBarClass declares none.
	/// </summary>
	[ComVisible(false)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface IStatusBarEvents_Event
	{
	}

	[ComImport]
	[Guid("8E3867A1-8586-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(StatusBarClass))]
	public interface StatusBar : IStatusBar, IStatusBarEvents_Event
	{
	}

	[ComImport]
	[Guid("1EFB6599-857C-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(TabClass))]
	public interface Tab : ITab
	{
	}

	[ComImport]
	[Guid("1EFB6597-857C-11D1-B16A-00C0F0283628")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface ITabs : IEnumerable
	{
		/// <summary>
		/// Item's get and put share DispId 2. In ITabs, Add is 5 and Item is 2, whereas in IPanels
		/// Add is 2 and Item is 4, so ids cannot be copied from one collection to the other.
		/// </summary>
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Tab get_Item([In] [MarshalAs(UnmanagedType.Struct)] ref object pvIndex);

		[DispId(2)]
		void set_Item([In] [MarshalAs(UnmanagedType.Struct)] ref object pvIndex, [In] [MarshalAs(UnmanagedType.Interface)] Tab ppTab);

		[DispId(3)]
		void Remove([In] [MarshalAs(UnmanagedType.Struct)] ref object pvIndex);

		[DispId(4)]
		void Clear();

		/// <summary>
		/// All four arguments are optional by-ref VARIANTs, so a caller can omit any of them.
		/// </summary>
		[DispId(5)]
		[return: MarshalAs(UnmanagedType.Interface)]
		Tab Add([In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object pvIndex, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object pvKey, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object pvCaption, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object pvImage);

		[DispId(-4)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef = typeof(EnumeratorToEnumVariantMarshaler))]
		new IEnumerator GetEnumerator();
	}

	[ComImport]
	[Guid("1EFB6597-857C-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(TabsClass))]
	public interface Tabs : ITabs
	{
	}

	/// <summary>
	/// The tab strip's events as .NET events; TabStripClass declares none.
	/// </summary>
	[ComVisible(false)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface ITabStripEvents_Event
	{
	}

	[ComImport]
	[Guid("1EFB6594-857C-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(TabStripClass))]
	public interface TabStrip : ITabStrip, ITabStripEvents_Event
	{
	}

	[ComImport]
	[Guid("66833FE4-8583-11D1-B16A-00C0F0283628")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface IToolbar
	{
		[DispId(4)]
		void let_MouseIcon([In] [MarshalAs(UnmanagedType.Interface)] [ComAliasName("stdole.IPictureDisp")] IPictureDisp ppMouseIcon);

		/// <summary>
		/// MarshalAs IDispatch passes the argument as an IDispatch pointer, so the object must
		/// expose IDispatch. It is typed object rather than ImageList.
		/// </summary>
		[DispId(5)]
		void let_ImageList([In] [MarshalAs(UnmanagedType.IDispatch)] object ppImageList);

		[DispId(-550)]
		void Refresh();

		[DispId(10)]
		void Customize();

		/// <summary>
		/// The three strings go over as BSTRs. RestoreToolbar, at the next id, takes the same
		/// three.
		/// </summary>
		[DispId(11)]
		void SaveToolbar([In] [MarshalAs(UnmanagedType.BStr)] string Key, [In] [MarshalAs(UnmanagedType.BStr)] string Subkey, [In] [MarshalAs(UnmanagedType.BStr)] string Value);

		[DispId(12)]
		void RestoreToolbar([In] [MarshalAs(UnmanagedType.BStr)] string Key, [In] [MarshalAs(UnmanagedType.BStr)] string Subkey, [In] [MarshalAs(UnmanagedType.BStr)] string Value);

		[DispId(1552)]
		void OLEDrag();

		[DispId(-552)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void AboutBox();

		/// <summary>
		/// DisabledImageList and HotImageList at 17 and 18 take an IDispatch, like let_ImageList.
		/// </summary>
		[DispId(17)]
		void let_DisabledImageList([In] [MarshalAs(UnmanagedType.IDispatch)] object ppDisabledImageList);

		[DispId(18)]
		void let_HotImageList([In] [MarshalAs(UnmanagedType.IDispatch)] object ppHotImageList);
	}

	/// <summary>
	/// The toolbar's events as .NET events; ToolbarClass declares none.
	/// </summary>
	[ComVisible(false)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public interface IToolbarEvents_Event
	{
	}

	[ComImport]
	[Guid("66833FE4-8583-11D1-B16A-00C0F0283628")]
	[CoClass(typeof(ToolbarClass))]
	public interface Toolbar : IToolbar, IToolbarEvents_Event
	{
	}

	/// <summary>
	/// A tree node, as the explorer window's events hand it over (069).
	/// </summary>
	[ComImport]
	[Guid("C74190B8-8589-11D1-B16A-00C0F0283628")]
	public interface Node : INode
	{
	}
}
