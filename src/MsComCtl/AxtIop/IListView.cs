/*
 * Declares an imported dual COM interface to the ListView control object. It has property puts for
 * drop highlight, icon lists, mouse icon, selected item and picture, plus FindItem,
 * GetFirstVisible, HitTest, label editing, dragging, Refresh and AboutBox. Failing HRESULTs raise
 * managed exceptions, except from the two PreserveSig methods.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using stdole;

namespace MsComCtl.AxtIop
{
	[Guid("BDD1F049-858B-11D1-B16A-00C0F0283628")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface IListView
	{
		/// <summary>
		/// The item goes across as a VARIANT passed by reference, while the image-list setters
		/// below take a bare IDispatch pointer.
		/// </summary>
		[DispId(3)]
		[TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
		void let_DropHighlight([In][MarshalAs(UnmanagedType.Struct)] ref object ppIListItem);

		[DispId(6)]
		void let_Icons([In][MarshalAs(UnmanagedType.IDispatch)] object ppIcons);

		[DispId(10)]
		void let_MouseIcon(
			[In]
			[MarshalAs(UnmanagedType.Interface)]
			[ComAliasName("stdole.IPictureDisp")]
			IPictureDisp ppMouseIcon);

		[TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
		[DispId(13)]
		void let_SelectedItem([In][MarshalAs(UnmanagedType.Struct)] ref object ppListItem);

		[DispId(14)]
		void let_SmallIcons([In][MarshalAs(UnmanagedType.IDispatch)] object ppImageList);

		/// <summary>
		/// sz is sent as a BSTR, and Where, Index and fPartial are optional VARIANTs passed by
		/// reference.
		/// </summary>
		[DispId(19)]
		[return: MarshalAs(UnmanagedType.Interface)]
		ListItem FindItem(
			[In][MarshalAs(UnmanagedType.BStr)] string sz,
			[In]
			[Optional]
			[MarshalAs(UnmanagedType.Struct)]
			ref object Where,
			[In]
			[Optional]
			[MarshalAs(UnmanagedType.Struct)]
			ref object Index,
			[In]
			[Optional]
			[MarshalAs(UnmanagedType.Struct)]
			ref object fPartial);

		[DispId(20)]
		[return: MarshalAs(UnmanagedType.Interface)]
		ListItem GetFirstVisible();

		[DispId(21)]
		[TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
		[return: MarshalAs(UnmanagedType.Interface)]
		ListItem HitTest([In] float x, [In] float y);

		[DispId(22)]
		void StartLabelEdit();

		[DispId(1552)]
		void OLEDrag();

		/// <summary>
		/// PreserveSig on a void method discards the HRESULT, so a failed Refresh or AboutBox
		/// raises no exception.
		/// </summary>
		[PreserveSig]
		[DispId(-550)]
		void Refresh();

		[PreserveSig]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(-552)]
		void AboutBox();

		[DispId(31)]
		void let_Picture([In][MarshalAs(UnmanagedType.Interface)][ComAliasName("stdole.IPictureDisp")] IPictureDisp ppPictureDisp);

		[DispId(32)]
		void let_ColumnHeaderIcons([In][MarshalAs(UnmanagedType.IDispatch)] object ppImageList);
	}
}
