/*
 * Declares a COM interface with no managed bodies, whose calls go to a native object through its
 * interface pointer. Each member carries a dispatch ID, and its parameters are passed by reference
 * as COM pointers. Init takes the host environment, the add-in, two settings objects, a DAO
 * workspace and a marker engine.
 */
namespace ZenteNia
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport with this Guid binds the interface to the native identity. With no InterfaceType
    /// attribute it is treated as dual, so declaration order fixes vtable slots and reordering
    /// members misroutes calls.
    /// </summary>
    [ComImport, Guid("4CE897D9-110D-4F6B-9E84-397A329D7F2F"), TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface CSpChecker___v0
    {
        [DispId(0x60010000)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 oDTE, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn oAddIn, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace, ref bool EmptyGrid, [MarshalAs(UnmanagedType.Interface)] ref SyvoRix.CodeSMART10.MarkerServer.Engine markerServer);
        [DispId(0x60010001)]
        void ResetHighlightSettings(ref bool bMarkersSpellChecker);
        [DispId(0x60010002)]
        void ClearMarkers([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [DispId(0x60010003)]
        void ExecuteCommand(ref int CommandID);
        /// <summary>
        /// A caller that omits NoMsgBox passes true.
        /// </summary>
        [DispId(0x60010004)]
        void DoSpellingCheck([Optional, DefaultParameterValue(true)] ref bool NoMsgBox);
        [DispId(0x60010005)]
        void Show();
        [DispId(0x60010006)]
        void MarkAllInActiveTextDocument();
        [DispId(0x60010007)]
        void MarkAllInTextDocument([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX);
        [DispId(0x60010008)]
        void Shutdown();
        [DispId(0x60010009)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.Window WindowObject();
        [DispId(0x6001000a)]
        void UpdateVisuals();
    }
}
