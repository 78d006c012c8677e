/*
 * Declares the dual COM collection interface for list items, with adding, clearing, reading by
 * index, removing and enumerating. Unlike the image collection it has no indexed setter, so this
 * interface gives no way to assign an item at an index. Its IEnumerable base lets foreach walk the
 * items.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace MsComCtl.AxtIop
{
	[Guid("BDD1F04C-858B-11D1-B16A-00C0F0283628")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface IListItems : IEnumerable
	{
		/// <summary>
		/// All five arguments are optional VARIANTs passed by reference, and any that are left out
		/// can be given as Type.Missing, which the control receives as an omitted argument.
		/// </summary>
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(2)]
		ListItem Add(
			[In][Optional][MarshalAs(UnmanagedType.Struct)] ref object Index,
			[In][Optional][MarshalAs(UnmanagedType.Struct)] ref object Key,
			[In][Optional][MarshalAs(UnmanagedType.Struct)] ref object Text,
			[In][Optional][MarshalAs(UnmanagedType.Struct)] ref object Icon,
			[In][Optional][MarshalAs(UnmanagedType.Struct)] ref object SmallIcon);

		[DispId(3)]
		void Clear();

		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(4)]
		ListItem get_Item([In][MarshalAs(UnmanagedType.Struct)] ref object Index);

		[DispId(5)]
		void Remove([In][MarshalAs(UnmanagedType.Struct)] ref object Index);

		/// <summary>
		/// The runtime implements this method, and the custom marshaler turns the native enumerator
		/// into the IEnumerator that foreach calls through IEnumerable.
		/// </summary>
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(-4)]
		IEnumerator GetEnumerator();
	}
}
