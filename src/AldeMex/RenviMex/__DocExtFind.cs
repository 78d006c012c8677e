/*
 * Declares a COM dispatch interface of eleven parameter-level methods, each bound to a fixed
 * DispId, and one delegate per method with the identical signature. COM clients invoke the
 * interface members through IDispatch by those ids, and the delegates give .NET code a matching
 * handler type for each call, with ref arguments able to flow back.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using GridEX20;
namespace RenviMex
{

	/// <summary>
	/// COM identifies this interface by its Guid and IDispatch callers address members by DispId,
	/// so changing either breaks binding with existing callers.
	/// </summary>
	[ComImport()]
	[TypeLibType(4240)]
	[InterfaceType(2)]
	[Guid("4A0E2DB8-FBE8-4D0F-B7D8-517722B899AA")]
	public interface __DocExtFind
	{
		/// <summary>
		/// Every argument is marshalled in and out, so values the implementation assigns are
		/// returned to the caller; HitExtraInfo travels as a BSTR.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(1)]
		void FindMenuPopupAsked([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] [MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(2)]
		void FindNewAsked();
		/// <summary>
		/// The control arrives as an IDispatch reference and may be replaced by the callee.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(3)]
		void FindSelectInCode([In, Out] [MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(4)]
		void NewFind();
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(5)]
		void Refresh();
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(6)]
		void CollapseAll();
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(7)]
		void ExpandAll();
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(8)]
		void ClearAll();
		/// <summary>
		/// iPane is passed by reference and may be changed, while FindID is passed by value only.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(9)]
		void HistorySearch([In, Out] ref short iPane, [In] short FindID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(10)]
		void HistoryReplace([In, Out] ref short iPane, [In] short FindID);
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(11)]
		void FindText([In, Out] [MarshalAs(UnmanagedType.BStr)] ref string sText);
	}

	/// <summary>
	/// The delegates are hidden from COM; each must keep the exact signature of its interface
	/// method so handlers can forward the same arguments.
	/// </summary>
	[ComVisible(false)]
	public delegate void __DocExtFind_ClearAllEventHandler();

	[ComVisible(false)]
	public delegate void __DocExtFind_CollapseAllEventHandler();

	[ComVisible(false)]
	public delegate void __DocExtFind_ExpandAllEventHandler();

	/// <summary>
	/// Keeps the ref parameters so a handler's changes reach the caller.
	/// </summary>
	[ComVisible(false)]
	public delegate void __DocExtFind_FindMenuPopupAskedEventHandler([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] [MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);

	[ComVisible(false)]
	public delegate void __DocExtFind_FindNewAskedEventHandler();

	[ComVisible(false)]
	public delegate void __DocExtFind_FindSelectInCodeEventHandler([In, Out] [MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);

	[ComVisible(false)]
	public delegate void __DocExtFind_FindTextEventHandler([In, Out] [MarshalAs(UnmanagedType.BStr)] ref string sText);

	[ComVisible(false)]
	public delegate void __DocExtFind_HistoryReplaceEventHandler([In, Out] ref short iPane, [In] short FindID);

	[ComVisible(false)]
	public delegate void __DocExtFind_HistorySearchEventHandler([In, Out] ref short iPane, [In] short FindID);

	[ComVisible(false)]
	public delegate void __DocExtFind_NewFindEventHandler();

	[ComVisible(false)]
	public delegate void __DocExtFind_RefreshEventHandler();
}
