/*
 * Declares an imported dual COM interface for the combo control: property puts for font, image
 * list, mouse icon and selected item, plus GetFirstVisible, Refresh, OLEDrag and AboutBox. None of
 * these members uses PreserveSig, so a failing HRESULT from the control surfaces as a managed
 * exception.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using stdole;

namespace MsComCtl.AxtIop
{
	[Guid("DD9DA664-8594-11D1-B16A-00C0F0283628")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface IImageCombo
	{
		[DispId(-512)]
		void let_Font(
			[In]
			[MarshalAs(UnmanagedType.Interface)]
			[ComAliasName("stdole.IFontDisp")]
			IFontDisp ppFont);

		/// <summary>
		/// The image list goes across as a bare IDispatch pointer rather than a VARIANT, so it must
		/// be a dispatch-capable object.
		/// </summary>
		[DispId(3)]
		void let_ImageList([In][MarshalAs(UnmanagedType.IDispatch)] object ppImageList);

		[DispId(10)]
		void let_MouseIcon(
			[In]
			[MarshalAs(UnmanagedType.Interface)]
			[ComAliasName("stdole.IPictureDisp")]
			IPictureDisp ppMouseIcon);

		[DispId(14)]
		void let_SelectedItem([In][MarshalAs(UnmanagedType.Struct)] ref object ppIComboItem);

		[DispId(-552)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void AboutBox();

		[DispId(30)]
		[return: MarshalAs(UnmanagedType.Interface)]
		ComboItem GetFirstVisible();

		[DispId(-550)]
		void Refresh();

		[DispId(1552)]
		void OLEDrag();
	}
}
