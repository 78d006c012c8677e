/*
 * Declares a COM interface through which this program passes host objects to a COM component and
 * then drives it. Init receives the EnvDTE DTE and AddIn, two SolvaRen.CAppSettings objects, a DAO
 * workspace and an EmptyGrid flag. The other members run a command by ID, run a check, show or
 * shut down the component, and return its EnvDTE window.
 */
namespace ZalviTra
{
    using EnvDTE;
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    /// <summary>
    /// The Guid must equal the interface ID the COM object reports. The TypeLibType flags mark the
    /// interface dual, dispatchable, non-extensible and hidden, so calls can bind through either
    /// the vtable or IDispatch.
    /// </summary>
    [Guid("926AF805-D7B4-4D62-81C6-D45E109FDACC"), ComImport, TypeLibType((short) 0x10d0)]
    public interface _CSpChecker
    {
        /// <summary>
        /// Every argument is ref with In and Out. The COM side may therefore replace any of the
        /// passed objects or the flag, and the caller's variables then hold whatever it wrote back.
        /// </summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE oDTE, [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn oAddIn, [In, Out, MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKCU, [In, Out, MarshalAs(UnmanagedType.Interface)] ref SolvaRen.CAppSettings AppSettingsObject_HKLM, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [In, Out] ref bool EmptyGrid);
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ExecuteCommand([In, Out] ref int CommandID);
        /// <summary>
        /// NoMsgBox defaults to false when a caller omits it, which COM interop allows for ref
        /// parameters.
        /// </summary>
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DoSpellingCheck([In, Out, Optional, DefaultParameterValue(false)] ref bool NoMsgBox);
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Show();
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Shutdown();
        /// <summary>
        /// The interface pointer comes back wrapped in a runtime callable wrapper, and a null
        /// pointer becomes null.
        /// </summary>
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
    }
}
