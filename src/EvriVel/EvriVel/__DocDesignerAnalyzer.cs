/*
 * Declares a dispatch-only COM interface with seven members invoked by DispIds 1 to 7. Next to it
 * are delegates that mirror six of those member signatures for managed handlers. Most members take
 * no arguments, while FindMenuPopupAsked and FindSelectInCode pass their values by reference, so a
 * handler's changes flow back to the caller.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace EvriVel
{
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[Guid("52484FD4-E765-4338-AC26-174425B50387")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
	public interface __DocDesignerAnalyzer
	{
		/// <summary>
		/// Every argument is [In][Out] by reference, so a handler may change the position, flags,
		/// row count or hit text, and the caller receives the updated values after the call
		/// returns.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void FindMenuPopupAsked([In][Out] ref float X, [In][Out] ref float Y, [In][Out] ref bool GroupByBoxVisible, [In][Out] ref int RowCount, [In][Out] ref bool IsRowSelected, [MarshalAs(UnmanagedType.BStr)][In][Out] ref string HitExtraInfo);

		/// <summary>
		/// The object is marshaled as an IDispatch pointer in both directions, so a handler can
		/// replace it with another dispatch object, and the caller then receives that new
		/// reference.
		/// </summary>
		[DispId(2)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void FindSelectInCode([MarshalAs(UnmanagedType.IDispatch)][In][Out] ref object GridExControl);

		/// <summary>
		/// This member has no parameters, so the DispId alone identifies the notification being
		/// raised.
		/// </summary>
		[DispId(3)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void NewFindDA();

		[DispId(4)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void Refresh();

		[DispId(5)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void CollapseAll();

		[DispId(6)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void ExpandAll();

		[DispId(7)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void ClearAll();
	}

	[ComVisible(false)]
	public delegate void __DocDesignerAnalyzer_ClearAllEventHandler();

	[ComVisible(false)]
	public delegate void __DocDesignerAnalyzer_CollapseAllEventHandler();

	[ComVisible(false)]
	public delegate void __DocDesignerAnalyzer_ExpandAllEventHandler();

	/// <summary>
	/// This delegate must repeat the ref modifiers and the BStr marshaling of FindMenuPopupAsked
	/// exactly. Otherwise a handler cannot be bound to it, and any values it writes back would not
	/// reach the caller.
	/// </summary>
	[ComVisible(false)]
	public delegate void __DocDesignerAnalyzer_FindMenuPopupAskedEventHandler([In][Out] ref float X, [In][Out] ref float Y, [In][Out] ref bool GroupByBoxVisible, [In][Out] ref int RowCount, [In][Out] ref bool IsRowSelected, [MarshalAs(UnmanagedType.BStr)][In][Out] ref string HitExtraInfo);

	[ComVisible(false)]
	public delegate void __DocDesignerAnalyzer_NewFindDAEventHandler();

	[ComVisible(false)]
	public delegate void __DocDesignerAnalyzer_RefreshEventHandler();
}
