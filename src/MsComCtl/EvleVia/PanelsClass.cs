/*
 * Panel collection backed by a COM object: Add, Clear, Remove and the Item pair forward to it, and
 * GetEnumerator lets foreach walk the panels.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.CustomMarshalers;

namespace MsComCtl.EvleVia
{
	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("8E3867A5-8586-11D1-B16A-00C0F0283628")]
	public class PanelsClass : IPanels, Panels, IEnumerable
	{
		/// <summary>
		/// Every argument is optional and passed by reference as a VARIANT, so callers can supply
		/// only the ones they need.
		/// </summary>
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Panel Add([In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object Index, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object Key, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object Text, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object Style, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] ref object Picture);

		[DispId(3)]
		public virtual extern void Clear();

		[DispId(4)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Panel get_Item([In] [MarshalAs(UnmanagedType.Struct)] ref object Index);

		/// <summary>
		/// Shares dispatch id 4 with get_Item, so COM sees the two as the getter and setter of one
		/// indexed property.
		/// </summary>
		[DispId(4)]
		public virtual extern void set_Item([In] [MarshalAs(UnmanagedType.Struct)] ref object Index, [In] [MarshalAs(UnmanagedType.Interface)] Panel ppPanel);

		[DispId(5)]
		public virtual extern void Remove([In] [MarshalAs(UnmanagedType.Struct)] ref object Index);

		/// <summary>
		/// The custom marshaler turns the COM enumerator into a .NET IEnumerator, which is what
		/// lets foreach iterate the collection.
		/// </summary>
		[DispId(-4)]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalTypeRef = typeof(EnumeratorToEnumVariantMarshaler))]
		public virtual extern IEnumerator GetEnumerator();
	}
}
