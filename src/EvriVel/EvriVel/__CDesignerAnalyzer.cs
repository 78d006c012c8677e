/*
 * Declares a dispatch-only COM interface whose four members are reached by IDispatch::Invoke using
 * DispIds 1 to 4, not through the vtable. It also declares a delegate whose parameter list matches
 * MenuPopupAsked, so a managed handler can receive the same eight values. Every parameter is
 * input-only.
 */
using EnvDTE;
using System;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace EvriVel
{
	[ComImport]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[Guid("F7F7C41F-B4F4-4426-842F-C107B4419C81")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
	public interface __CDesignerAnalyzer
	{
		/// <summary>
		/// The coordinates arrive as 32-bit floats, followed by state flags, a row count and a
		/// BSTR. Because all of these are [In], any change made by a handler is not returned to the
		/// caller.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void MenuPopupAsked([In] float X, [In] float Y, [In] bool Docked, [In] bool GroupByBoxVisible, [In] int RowCount, [In] bool IsRowSelected, [In] bool CanRefresh, [MarshalAs(UnmanagedType.BStr)][In] string HitExtraInfo);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void OperationAsked([In] short CommandID, [MarshalAs(UnmanagedType.BStr)][In] string AdditionalData);

		/// <summary>
		/// The project item is marshaled as a COM interface pointer to an EnvDTE ProjectItem, and
		/// the control name is marshaled as a BSTR.
		/// </summary>
		[DispId(3)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void BrowseInCodeAsked([MarshalAs(UnmanagedType.Interface)][In] ProjectItem oProjectItem, [MarshalAs(UnmanagedType.BStr)][In] string ControlName);

		[DispId(4)]
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void BrowseInCodeDiffSize([MarshalAs(UnmanagedType.Interface)][In] ProjectItem oProjectItem, [MarshalAs(UnmanagedType.BStr)][In] string ControlName1, [MarshalAs(UnmanagedType.BStr)][In] string ControlName2);
	}

	/// <summary>
	/// ComVisible(false) keeps this delegate out of COM exposure. Its signature must stay identical
	/// to MenuPopupAsked, including the BStr marshaling on HitExtraInfo, for a handler to be bound
	/// to it.
	/// </summary>
	[ComVisible(false)]
	public delegate void __CDesignerAnalyzer_MenuPopupAskedEventHandler([In] float X, [In] float Y, [In] bool Docked, [In] bool GroupByBoxVisible, [In] int RowCount, [In] bool IsRowSelected, [In] bool CanRefresh, [MarshalAs(UnmanagedType.BStr)][In] string HitExtraInfo);
}
