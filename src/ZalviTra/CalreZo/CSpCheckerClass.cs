/*
 * Declares a managed wrapper for a COM class whose methods all run in the native server. Each
 * extern member marked MethodImplOptions.InternalCall is forwarded by the runtime to the COM
 * object. The class implements the dual interface _CSpChecker and repeats its DispIds. It names
 * __CSpChecker as the source of the events that managed code subscribes to.
 */
namespace CalreZo
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The Guid is the class identifier the runtime uses to create the COM object.
    /// ClassInterfaceType.None stops a class interface from being generated. The event source
    /// string ends in two nulls because it is a null-separated list.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("CalreZo.__CSpChecker\0\0"), Guid("217EB5A9-162D-412D-AD6B-C04858DEA067"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CSpCheckerClass : _CSpChecker, CSpChecker, __CSpChecker_Event
    {
        /// <summary>
        /// All seven arguments, including EmptyGrid, are passed by ref. The native side may replace
        /// any of them, and the new values are copied back into the caller's variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809354)]
        public virtual extern void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE oDTE, [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn oAddIn, [In, Out, MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKCU, [In, Out, MarshalAs(UnmanagedType.Interface)] ref CyvaTor.CAppSettings AppSettingsObject_HKLM, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, [In, Out] ref bool EmptyGrid, [In, Out, MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine markerServer);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809355)]
        public virtual extern void ResetHighlightSettings([In, Out] ref bool bMarkersSpellChecker);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809356)]
        public virtual extern void ClearMarkers([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809357)]
        public virtual extern void ExecuteCommand([In, Out] ref int CommandID);
        /// <summary>
        /// NoMsgBox is optional; when omitted, false is passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809358)]
        public virtual extern void DoSpellingCheck([Optional, DefaultParameterValue(false), In, Out] ref bool NoMsgBox);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809359)]
        public virtual extern void Show();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809360)]
        public virtual extern void MarkAllInActiveTextDocument();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809361)]
        public virtual extern void MarkAllInTextDocument([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809362)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809363)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.Window WindowObject();
    }
}
