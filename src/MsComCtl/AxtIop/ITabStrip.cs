/*
 * Declares a tab-strip ActiveX control's dual COM interface, made of property setters and
 * parameterless commands that are each bound by DispId.
 */
namespace MsComCtl.AxtIop {
	using System;
	using System.Runtime.InteropServices;
	
	
	[ComImport()]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[Guid("1EFB6594-857C-11D1-B16A-00C0F0283628")]
	public interface ITabStrip {
		
		[DispId(5)]
		void let_MouseIcon([In, MarshalAs(UnmanagedType.Interface)] [ComAliasName("stdole.IPictureDisp")] stdole.IPictureDisp ppMouseIcon);
		
		[DispId(13)]
		void let_ImageList([In, MarshalAs(UnmanagedType.IDispatch)] object ppImageList);
		
		/// <summary>
		/// The selected item travels as a VARIANT by ref and is marked non-browsable in the type
		/// library.
		/// </summary>
		[TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
		[DispId(15)]
		void let_SelectedItem([In, MarshalAs(UnmanagedType.Struct)] ref object ppSelectedItem);
		
		[DispId(-550)]
		void Refresh();
		
		[DispId(1552)]
		void OLEDrag();
		
		[DispId(-552)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		void AboutBox();
		
		[DispId(22)]
		void DeselectAll();
	}
}
