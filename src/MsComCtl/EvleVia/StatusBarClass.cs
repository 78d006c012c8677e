/*
 * Wraps the status bar COM control: Refresh, OLEDrag and AboutBox forward to the COM object, and
 * events arrive through the interface named in ComSourceInterfaces.
 */
using System;
using System.Runtime.InteropServices;
using stdole;

namespace MsComCtl.EvleVia
{
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl)]
	[Guid("8E3867A3-8586-11D1-B16A-00C0F0283628")]
	[ComSourceInterfaces("MsComCtl.EvleVia.IStatusBarEvents\0\0")]
	public class StatusBarClass : IStatusBar, StatusBar, IStatusBarEvents_Event
	{
		[DispId(5)]
		public virtual extern void let_MouseIcon([In] [MarshalAs(UnmanagedType.Interface)] [ComAliasName("stdole.IPictureDisp")] IPictureDisp ppMouseIcon);

		/// <summary>
		/// Uses the same dispatch id, -550, as Refresh on the other control wrappers here.
		/// </summary>
		[DispId(-550)]
		public virtual extern void Refresh();

		[DispId(1552)]
		public virtual extern void OLEDrag();

		[DispId(-552)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		public virtual extern void AboutBox();
	}
}
