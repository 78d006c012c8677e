/*
 * Wraps the toolbar COM control: its setters pass a picture and image lists, Customize,
 * SaveToolbar and RestoreToolbar forward straight to the control, and events come through
 * IToolbarEvents.
 */
using System;
using System.Runtime.InteropServices;
using stdole;

namespace MsComCtl.EvleVia
{
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl)]
	[Guid("66833FE6-8583-11D1-B16A-00C0F0283628")]
	[ComSourceInterfaces("MsComCtl.EvleVia.IToolbarEvents\0\0")]
	public class ToolbarClass : IToolbar, Toolbar, IToolbarEvents_Event
	{
		[DispId(4)]
		public virtual extern void let_MouseIcon([In] [MarshalAs(UnmanagedType.Interface)] [ComAliasName("stdole.IPictureDisp")] IPictureDisp ppMouseIcon);

		/// <summary>
		/// This and the disabled and hot image-list setters all marshal as IDispatch, so the
		/// compiler accepts any object here.
		/// </summary>
		[DispId(5)]
		public virtual extern void let_ImageList([In] [MarshalAs(UnmanagedType.IDispatch)] object ppImageList);

		[DispId(-550)]
		public virtual extern void Refresh();

		[DispId(10)]
		public virtual extern void Customize();

		/// <summary>
		/// Each string is marshaled as a BSTR, and the method takes the same three arguments as
		/// RestoreToolbar.
		/// </summary>
		[DispId(11)]
		public virtual extern void SaveToolbar([In] [MarshalAs(UnmanagedType.BStr)] string Key, [In] [MarshalAs(UnmanagedType.BStr)] string Subkey, [In] [MarshalAs(UnmanagedType.BStr)] string Value);

		[DispId(12)]
		public virtual extern void RestoreToolbar([In] [MarshalAs(UnmanagedType.BStr)] string Key, [In] [MarshalAs(UnmanagedType.BStr)] string Subkey, [In] [MarshalAs(UnmanagedType.BStr)] string Value);

		/// <summary>
		/// Shares dispatch id 1552 with OLEDrag on the other control wrappers here.
		/// </summary>
		[DispId(1552)]
		public virtual extern void OLEDrag();

		[DispId(-552)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		public virtual extern void AboutBox();

		[DispId(17)]
		public virtual extern void let_DisabledImageList([In] [MarshalAs(UnmanagedType.IDispatch)] object ppDisabledImageList);

		[DispId(18)]
		public virtual extern void let_HotImageList([In] [MarshalAs(UnmanagedType.IDispatch)] object ppHotImageList);
	}
}
