/*
 * Wraps a creatable, licensed progress bar COM control, and its event interface is named in
 * ComSourceInterfaces so .NET handlers can attach to its events.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;
using stdole;

namespace MsComCtl.EvleVia
{
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl)]
	[Guid("35053A22-8589-11D1-B16A-00C0F0283628")]
	[DefaultMember("ControlDefault")]
	[ComSourceInterfaces("MsComCtl.EvleVia.IProgressBarEvents\0\0")]
	public class ProgressBarClass : IProgressBar, ProgressBar, IProgressBarEvents_Event
	{
		/// <summary>
		/// Passes the stdole picture to the control as an interface pointer.
		/// </summary>
		[DispId(4)]
		public virtual extern void let_MouseIcon([In] [MarshalAs(UnmanagedType.Interface)] [ComAliasName("stdole.IPictureDisp")] IPictureDisp ppPictureDisp);

		[DispId(1552)]
		public virtual extern void OLEDrag();

		/// <summary>
		/// Hidden from type library browsers, but still callable from code.
		/// </summary>
		[DispId(-552)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		public virtual extern void AboutBox();

		[DispId(-550)]
		public virtual extern void Refresh();
	}
}
