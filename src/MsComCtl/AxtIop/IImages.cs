/*
 * Declares the dual COM collection interface for list images, with add, clear, indexed get and
 * set, remove and enumeration. Inheriting IEnumerable lets managed code run foreach over the
 * collection, and the runtime rather than managed code supplies GetEnumerator.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace MsComCtl.AxtIop
{
	[Guid("2C247F24-8591-11D1-B16A-00C0F0283628")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface IImages : IEnumerable
	{
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(2)]
		ListImage Add(
			[In][Optional][MarshalAs(UnmanagedType.Struct)] ref object Index,
			[In][Optional][MarshalAs(UnmanagedType.Struct)] ref object Key,
			[In][Optional][MarshalAs(UnmanagedType.Struct)] ref object Picture);

		[DispId(3)]
		void Clear();

		/// <summary>
		/// get_Item and set_Item share dispatch id 4, which makes them the read and write halves of
		/// one indexed property, and both pass Index as a VARIANT by reference.
		/// </summary>
		[DispId(4)]
		[return: MarshalAs(UnmanagedType.Interface)]
		ListImage get_Item([In][MarshalAs(UnmanagedType.Struct)] ref object Index);

		[DispId(4)]
		void set_Item([In][MarshalAs(UnmanagedType.Struct)] ref object Index, [In][MarshalAs(UnmanagedType.Interface)] ListImage Item);

		[DispId(5)]
		void Remove([In][MarshalAs(UnmanagedType.Struct)] ref object Index);

		/// <summary>
		/// Dispatch id -4 is the standard enumerator id, and the custom marshaler wraps the
		/// returned native enumerator as an IEnumerator.
		/// </summary>
		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(-4)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		IEnumerator GetEnumerator();
	}
}
