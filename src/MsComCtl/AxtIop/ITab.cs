/*
 * Declares a tab item's dual COM interface, which exposes only a Tag setter taking any value
 * marshaled as a VARIANT.
 */
namespace MsComCtl.AxtIop {
	using System;
	using System.Reflection;
	using System.Runtime.InteropServices;
	
	
	[ComImport()]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[Guid("1EFB6599-857C-11D1-B16A-00C0F0283628")]
	[DefaultMember("_ObjectDefault")]
	public interface ITab {
		
		[DispId(1)]
		void let_Tag([In, MarshalAs(UnmanagedType.Struct)] object pvTag);
	}
}
