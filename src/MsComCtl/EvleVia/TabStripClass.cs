/*
 * Wraps the tab strip COM control, forwarding each extern call by dispatch id and exposing its
 * events through ITabStripEvents.
 */
using System;
using System.Runtime.InteropServices;
using stdole;

namespace MsComCtl.EvleVia
{
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl)]
	[Guid("1EFB6596-857C-11D1-B16A-00C0F0283628")]
	[ComSourceInterfaces("MsComCtl.EvleVia.ITabStripEvents\0\0")]
	public class TabStripClass : ITabStrip, TabStrip, ITabStripEvents_Event
	{
		[DispId(5)]
		public virtual extern void let_MouseIcon([In] [MarshalAs(UnmanagedType.Interface)] [ComAliasName("stdole.IPictureDisp")] IPictureDisp ppMouseIcon);

		/// <summary>
		/// Marshaled as an IDispatch pointer, so the argument is typed only as object here.
		/// </summary>
		[DispId(13)]
		public virtual extern void let_ImageList([In] [MarshalAs(UnmanagedType.IDispatch)] object ppImageList);

		/// <summary>
		/// Hidden from browsing, and takes its VARIANT by reference rather than by value like
		/// let_ImageList.
		/// </summary>
		[DispId(15)]
		[TypeLibFunc(TypeLibFuncFlags.FNonBrowsable)]
		public virtual extern void let_SelectedItem([In] [MarshalAs(UnmanagedType.Struct)] ref object ppSelectedItem);

		[DispId(-550)]
		public virtual extern void Refresh();

		[DispId(1552)]
		public virtual extern void OLEDrag();

		[DispId(-552)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		public virtual extern void AboutBox();

		[DispId(22)]
		public virtual extern void DeselectAll();
	}
}
