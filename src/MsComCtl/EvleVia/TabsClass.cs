/*
 * Tab collection backed by a COM object: Item, Add, Remove and Clear forward to it, and
 * GetEnumerator lets foreach walk the tabs.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.CustomMarshalers;

namespace MsComCtl.EvleVia
{
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("1EFB6598-857C-11D1-B16A-00C0F0283628")]
	public class TabsClass : ITabs, Tabs, IEnumerable
	{
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Tab get_Item([In] [MarshalAs(UnmanagedType.Struct)] ref object pvIndex);

		/// <summary>
		/// Shares a dispatch id with get_Item, which makes the pair one indexed property on the COM
		/// side.
		/// </summary>
		[DispId(2)]
		public virtual extern void set_Item([In] [MarshalAs(UnmanagedType.Struct)] ref object pvIndex, [In] [MarshalAs(UnmanagedType.Interface)] Tab ppTab);

		[DispId(3)]
		public virtual extern void Remove([In] [MarshalAs(UnmanagedType.Struct)] ref object pvIndex);

		[DispId(4)]
		public virtual extern void Clear();

		/// <summary>
		/// Unlike PanelsClass.Add, it takes no style or picture argument, and all four of its
		/// arguments are optional VARIANTs passed by reference.
		/// </summary>
		[DispId(5)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Tab Add([In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object pvIndex, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object pvKey, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object pvCaption, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object pvImage);

		/// <summary>
		/// Dispatch id -4 together with the custom marshaler exposes the COM enumerator as a .NET
		/// IEnumerator.
		/// </summary>
		[DispId(-4)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef = typeof(EnumeratorToEnumVariantMarshaler))]
		public virtual extern IEnumerator GetEnumerator();
	}
}
