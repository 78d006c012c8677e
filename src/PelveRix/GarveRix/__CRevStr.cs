/*
 * Declares a dispatch-only COM interface with a single FindMenuPopupAsked member, which has the
 * same seven by-reference parameters as __CBrowser and __CCommentsChecker. Each argument is marked
 * In and Out, so whatever the receiver writes reaches the caller's variables.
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
	/// Only the GUID distinguishes this interface from the other two interfaces with the same
	/// shape.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[Guid("91730DAA-7120-4800-AD21-A6C66B2F1A21")]
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface __CRevStr
	{
		/// <summary>
		/// The dispatch identifier 1 must match the type library entry for this member.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType = MethodCodeType.Runtime)]
		void FindMenuPopupAsked([In][Out] ref jgexHitTestConstants iHitTest, [In][Out] ref bool Docked, [In][Out] ref bool GroupByBoxVisible, [In][Out] ref int RowCount, [In][Out] ref bool IsRowSelected, [In][Out] ref bool CanRefresh, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
	}
}
