/*
 * Declares an imported dual COM interface for a list item: it sets the tag, CreateDragImage
 * returns an IPictureDisp, and EnsureVisible reports a bool.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using stdole;

namespace MsComCtl.AxtIop
{
	[Guid("BDD1F04E-858B-11D1-B16A-00C0F0283628")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface IListItem
	{
		[DispId(9)]
		void let_Tag([In][MarshalAs(UnmanagedType.Struct)] object pvTag);

		[return: MarshalAs(UnmanagedType.Interface)]
		[return: ComAliasName("stdole.IPictureDisp")]
		[DispId(14)]
		IPictureDisp CreateDragImage();

		/// <summary>
		/// Because the method is not PreserveSig, the bool is the retval and is marshaled as a
		/// VARIANT_BOOL.
		/// </summary>
		[DispId(15)]
		bool EnsureVisible();
	}
}
