/*
 * Wraps a single COM tab object whose default member is _ObjectDefault, and let_Tag forwards any
 * VARIANT value to it.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;

namespace MsComCtl.EvleVia
{
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[DefaultMember("_ObjectDefault")]
	[Guid("1EFB659A-857C-11D1-B16A-00C0F0283628")]
	public class TabClass : ITab, Tab
	{
		[DispId(1)]
		public virtual extern void let_Tag([In] [MarshalAs(UnmanagedType.Struct)] object pvTag);
	}
}
