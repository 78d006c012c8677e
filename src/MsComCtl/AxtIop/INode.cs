/*
 * Declares an imported dual COM interface for a node: it sets the tag, CreateDragImage returns an
 * IPictureDisp, and EnsureVisible reports a bool.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;
using stdole;

namespace MsComCtl.AxtIop
{
	[DefaultMember("_ObjectDefault")]
	[Guid("C74190B8-8589-11D1-B16A-00C0F0283628")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface INode
	{
		[DispId(18)]
		void let_Tag([In][MarshalAs(UnmanagedType.Struct)] object pvTag);

		[return: MarshalAs(UnmanagedType.Interface)]
		[return: ComAliasName("stdole.IPictureDisp")]
		[DispId(21)]
		IPictureDisp CreateDragImage();

		/// <summary>
		/// Because the method is not PreserveSig, the bool is the retval and is marshaled as a
		/// VARIANT_BOOL.
		/// </summary>
		[DispId(22)]
		bool EnsureVisible();
	}
}
