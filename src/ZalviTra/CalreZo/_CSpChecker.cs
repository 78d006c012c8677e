/*
 * Declares the dual COM interface through which the CSpChecker object is called, either through
 * its vtable or through IDispatch by DispId. CSpCheckerClass implements it and repeats each
 * DispId, so a change to a signature or DispId here must be made there too.
 */
namespace CalreZo
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// FDual and FDispatchable allow both vtable and IDispatch binding, FNonExtensible says no
    /// members are added at run time, and FHidden hides the interface from type browsers. Vtable
    /// calls bind by position, so the methods below must keep the server's order. Inserting or
    /// moving one shifts every later slot.
    /// </summary>
    [ComImport, Guid("4BCB088B-564F-4A95-A8BD-4BBB5DC2C7AC"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CSpChecker
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809354)]
        void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE oDTE, [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn oAddIn, [In, Out, MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [In, Out, MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [In, Out] ref bool EmptyGrid, [In, Out, MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServer);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809355)]
        void ResetHighlightSettings([In, Out] ref bool bMarkersSpellChecker);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809356)]
        void ClearMarkers([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809357)]
        void ExecuteCommand([In, Out] ref int CommandID);
        /// <summary>
        /// NoMsgBox defaults to false when the caller omits it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809358)]
        void DoSpellingCheck([Optional, DefaultParameterValue(false), In, Out] ref bool NoMsgBox);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809359)]
        void Show();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809360)]
        void MarkAllInActiveTextDocument();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809361)]
        void MarkAllInTextDocument([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809362)]
        void Shutdown();
        /// <summary>
        /// The returned Window arrives as a COM interface pointer, marshaled with
        /// UnmanagedType.Interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809363)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
    }
}
