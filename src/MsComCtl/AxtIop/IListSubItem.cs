/*
 * Declares a dual COM interface for a list subitem that only sets its tag, and unlike most sibling
 * interfaces its flags do not mark it hidden.
 */
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace MsComCtl.AxtIop
{
	[DefaultMember("Default")]
	[Guid("BDD1F055-858B-11D1-B16A-00C0F0283628")]
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface IListSubItem
	{
		[DispId(8)]
		void let_Tag([In][MarshalAs(UnmanagedType.Struct)] object pvTag);
	}
}
