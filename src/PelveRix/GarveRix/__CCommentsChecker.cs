/*
 * Declares a dispatch-only COM interface with a single FindMenuPopupAsked member. Its parameters
 * are the same as those on __CBrowser: a hit-test value, docking and group-box flags, a row count,
 * selection and refresh flags, and extra hit text. All of them are passed by reference so the
 * receiver can change them.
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
	/// The distinct GUID separates this interface from __CBrowser even though its member is
	/// identical.
	/// </summary>
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[Guid("172E6B32-0B1A-4800-A302-1B6407337A8C")]
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface __CCommentsChecker
	{
		/// <summary>
		/// PreserveSig keeps the declared void signature as is. DispId 1 is the identifier
		/// IDispatch callers use.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig, MethodCodeType = MethodCodeType.Runtime)]
		[DispId(1)]
		void FindMenuPopupAsked([In][Out] ref jgexHitTestConstants iHitTest, [In][Out] ref bool Docked, [In][Out] ref bool GroupByBoxVisible, [In][Out] ref int RowCount, [In][Out] ref bool IsRowSelected, [In][Out] ref bool CanRefresh, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
	}
}
