/*
 * Declares an imported dual COM interface, so each call goes straight to the native image object:
 * setting its tag, drawing it into a device context, and ExtractIcon, which returns an
 * IPictureDisp.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using stdole;

namespace MsComCtl.AxtIop
{
	[Guid("2C247F26-8591-11D1-B16A-00C0F0283628")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface IImage
	{
		[DispId(6)]
		void let_Tag([In][MarshalAs(UnmanagedType.Struct)] object pvTag);

		/// <summary>
		/// hDC crosses as a 32-bit int, and x, y and Style are VARIANTs passed by reference that
		/// can be given as Type.Missing to leave them out.
		/// </summary>
		[DispId(4)]
		void Draw(
			[In][ComAliasName("stdole.OLE_HANDLE")] int hDC,
			[In][Optional][MarshalAs(UnmanagedType.Struct)] ref object x,
			[In][Optional][MarshalAs(UnmanagedType.Struct)] ref object y,
			[In][Optional][MarshalAs(UnmanagedType.Struct)] ref object Style);

		[return: MarshalAs(UnmanagedType.Interface)]
		[return: ComAliasName("stdole.IPictureDisp")]
		[DispId(5)]
		IPictureDisp ExtractIcon();
	}
}
