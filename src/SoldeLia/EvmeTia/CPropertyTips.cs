/*
 * Declares the two COM interfaces of the property tips component: _CPropertyTips, a dual interface
 * whose ten methods the caller invokes, and __CPropertyTips, a dispatch-only source interface
 * whose two methods are the calls the component makes back to its event sinks. Neither has a
 * managed body, so every call goes through COM.
 */
namespace EvmeTia
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	// *****************************************************************************
	// Interface _CPropertyTips
	// *****************************************************************************
	[ComImport]
	[Guid("082832B0-1310-49C4-A546-2184D88E5B3A")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _CPropertyTips
	{
		/// <summary>
		/// DispIds run in order from 0x60030000 to 0x60030009; late-bound callers find members by
		/// these ids, so they must stay unchanged.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030000)]
		bool Visible();
		/// <summary>
		/// All three arguments are ref, and hMainWnd travels as a 32-bit int.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030001)]
		void Init([MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE VBEObject, ref int hMainWnd);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030002)]
		void Shutdown();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030003)]
		void RemoveItems();
		/// <summary>
		/// String2 is optional, yet it is still ref, so C# callers pass a variable for it.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030004)]
		void AddItem([MarshalAs(UnmanagedType.BStr)] ref string String1, [Optional, MarshalAs(UnmanagedType.BStr)] ref string String2);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030005)]
		void ShowTipWindow(ref int X, ref int Y);
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030006)]
		void HideTipWindow();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030007)]
		void StartTimer();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030008)]
		void StopTimer();
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0x60030009)]
		void SetTimerInterval(ref int iInterval);
	}

	// *****************************************************************************
	// Interface __CPropertyTips
	// *****************************************************************************
	[ComImport]
	[Guid("6F7541FE-8C96-44B7-8A90-7460A481BFB6")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface __CPropertyTips
	{
		/// <summary>
		/// PreserveSig keeps the void signature as written instead of turning a failing HRESULT
		/// into an exception; sinks are matched by DispIds 1 and 2.
		/// </summary>
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(1)]
		void OnTimer();
		[MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
		[DispId(2)]
		void CloseOnTimer();
	}
}
