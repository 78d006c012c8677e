/*
 * Declares a dispatch-only COM interface with one member, FindMenuPopupAsked. It passes a grid
 * hit-test value, several state flags, a row count and a BSTR of extra hit information, all by
 * reference. This lets the receiver read or overwrite each argument.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Permissions;
using System.Runtime.Versioning;
using GridEX20;

namespace GarveRix
{
	/// <summary>
	/// InterfaceIsIDispatch means every call goes through IDispatch by DispId, so the members'
	/// order in C# does not matter.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[Guid("9158FD8B-86AE-41FE-9F0B-48E4FA699CFB")]
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface __CBrowser
	{
		/// <summary>
		/// PreserveSig stops the runtime from rewriting the signature into an HRESULT-returning
		/// form.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1)]
		void FindMenuPopupAsked([In][Out] ref jgexHitTestConstants iHitTest, [In][Out] ref bool Docked, [In][Out] ref bool GroupByBoxVisible, [In][Out] ref int RowCount, [In][Out] ref bool IsRowSelected, [In][Out] ref bool CanRefresh, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
	}
}
