/*
 * Declares an imported dual COM interface that exposes Overlay and AboutBox of an image list to
 * managed code.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using stdole;

namespace MsComCtl.AxtIop
{
	[Guid("2C247F21-8591-11D1-B16A-00C0F0283628")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface IImageList
	{
		/// <summary>
		/// Both keys are required VARIANTs passed by reference, and the result comes back as an
		/// IPictureDisp interface.
		/// </summary>
		[return: MarshalAs(UnmanagedType.Interface)]
		[return: ComAliasName("stdole.IPictureDisp")]
		[DispId(6)]
		IPictureDisp Overlay(
			[In]
			[MarshalAs(UnmanagedType.Struct)]
			ref object Key1,
			[In]
			[MarshalAs(UnmanagedType.Struct)]
			ref object Key2);

		[TypeLibFunc(TypeLibFuncFlags.FHidden)]
		[DispId(-552)]
		void AboutBox();
	}
}
