/*
 * Declares the dual COM collection interface for list subitems, with add, clear, indexed read,
 * remove and enumeration. Its type-library flags leave out FHidden, so object browsers show it,
 * and its IEnumerable base lets foreach walk the subitems.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace MsComCtl.AxtIop
{
	[Guid("BDD1F053-858B-11D1-B16A-00C0F0283628")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface IListSubItems : IEnumerable
	{
		/// <summary>
		/// Every argument is an optional VARIANT passed by reference, so a caller can supply only
		/// Text, for example, and pass Type.Missing for Index, Key, ReportIcon and ToolTipText.
		/// </summary>
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(2)]
		ListSubItem Add(
			[In]
			[Optional]
			[MarshalAs(UnmanagedType.Struct)]
			ref object Index,
			[In]
			[Optional]
			[MarshalAs(UnmanagedType.Struct)]
			ref object Key,
			[In]
			[Optional]
			[MarshalAs(UnmanagedType.Struct)]
			ref object Text,
			[In]
			[Optional]
			[MarshalAs(UnmanagedType.Struct)]
			ref object ReportIcon,
			[In]
			[Optional]
			[MarshalAs(UnmanagedType.Struct)]
			ref object ToolTipText);

		[DispId(3)]
		void Clear();

		[DispId(4)]
		[return: MarshalAs(UnmanagedType.Interface)]
		ListSubItem get_Item([In][MarshalAs(UnmanagedType.Struct)] ref object Index);

		[DispId(5)]
		void Remove([In][MarshalAs(UnmanagedType.Struct)] ref object Index);

		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(-4)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		IEnumerator GetEnumerator();
	}
}
