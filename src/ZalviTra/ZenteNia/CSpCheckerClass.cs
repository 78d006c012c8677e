/*
 * Exposes an external COM component to managed code as a class that callers can create, but whose
 * members have no managed bodies. The runtime sends each call across COM, and arguments and return
 * values are marshalled according to their attributes. The class also names an event interface as
 * its source, so managed handlers can subscribe to events that the component raises.
 */
namespace ZenteNia
{
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    /// <summary>
    /// COM coclass wrapper: instances are created by the runtime from this GUID and every member
    /// forwards to the component, so the DispIds below must match its type library, not the order
    /// they are declared here.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("D7ADC623-918A-4509-BCA3-B46B89F7596C"), ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("ZenteNia.__CSpChecker\0\0")]
    public partial class CSpCheckerClass : _CSpChecker, CSpChecker, __CSpChecker_Event
    {
        /// <summary>
        /// The returned COM interface comes back wrapped as a managed Window object; it is not a
        /// copy made by this class.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60010009)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual EnvDTE.Window WindowObject();
        /// <summary>
        /// The ID is passed by ref, so the component can overwrite the caller's variable.
        /// </summary>
        [DispId(0x60010003)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void ExecuteCommand(ref int CommandID);
        [DispId(0x60010001)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void ResetHighlightSettings(ref bool bMarkersSpellChecker);
        /// <summary>
        /// If a caller leaves this argument out, true is passed.
        /// </summary>
        [DispId(0x60010004)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void DoSpellingCheck([Optional, DefaultParameterValue(true)] ref bool NoMsgBox);
        [DispId(0x60010006)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void MarkAllInActiveTextDocument();
        /// <summary>
        /// Unlike MarkAllInActiveTextDocument, this call works on the document the caller names.
        /// </summary>
        [DispId(0x60010007)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void MarkAllInTextDocument([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [DispId(0x60010002)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void ClearMarkers([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        /// <summary>
        /// All seven arguments are passed by ref. The two settings objects have the same type, so
        /// passing them in swapped order still compiles.
        /// </summary>
        [DispId(0x60010000)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 oDTE, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn oAddIn, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, ref bool EmptyGrid, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServer);
        [DispId(0x60010005)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Show();
        [DispId(0x60010008)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void Shutdown();
        /// <summary>
        /// The DispId breaks the declaration order, which is harmless because calls are dispatched
        /// by DispId.
        /// </summary>
        [DispId(0x6001000a)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void UpdateVisuals();
    }
}
