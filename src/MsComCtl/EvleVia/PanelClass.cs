/*
 * Wraps a COM panel object: the ComImport class has no .NET body, so each extern call is forwarded
 * to the COM object by its dispatch id.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;
using stdole;

namespace MsComCtl.EvleVia
{
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[DefaultMember("_ObjectDefault")]
	[Guid("8E3867AB-8586-11D1-B16A-00C0F0283628")]
	public class PanelClass : IPanel, Panel
	{
		[DispId(14)]
		public virtual extern void let_Tag([In] [MarshalAs(UnmanagedType.Struct)] object pvTag);

		/// <summary>
		/// Passes the stdole picture to the COM object as an interface pointer.
		/// </summary>
		[DispId(9)]
		public virtual extern void let_Picture([In] [MarshalAs(UnmanagedType.Interface)] [ComAliasName("stdole.IPictureDisp")] IPictureDisp ppPicture);
	}
}
