namespace WelmeVia
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Dual default interface of the auto text manager: Init with the environment, settings and
    /// databases, then Show opens the manager dialog and ParseUDParameters fills the user defined
    /// parameters of an entry's text. Declared from its callers (the Various parts' AutoText and
    /// the VS 2003 connector); the GUIDs are this declaration's own.
    /// </summary>
    [ComImport, Guid("44B1D188-3643-4DCB-8F26-9A77B1315AAD"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CAutoTextManager
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oPersonalDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oTeamDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        void Show([MarshalAs(UnmanagedType.BStr)] ref string SeekWord, [MarshalAs(UnmanagedType.BStr)] ref string NewText, [MarshalAs(UnmanagedType.BStr)] ref string Language);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ParseUDParameters(ref int MacroID, [MarshalAs(UnmanagedType.BStr)] ref string sText);
    }

    /// <summary>
    /// The coclass interface that callers declare (Dim x As CAutoTextManager).
    /// </summary>
    [ComImport, Guid("44B1D188-3643-4DCB-8F26-9A77B1315AAD"), CoClass(typeof(CAutoTextManagerClass))]
    public interface CAutoTextManager : _CAutoTextManager
    {
    }

    [ComImport, Guid("7E5C50C2-BE3C-4D74-B424-3A3AD8F74D77"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CAutoTextManagerClass : _CAutoTextManager, CAutoTextManager
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030000)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.AddIn AddInObject, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKCU, [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettingsObject_HKLM, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oPersonalDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Database oTeamDb, [MarshalAs(UnmanagedType.Interface)] ref DAO.Workspace csWorkspace);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030001)]
        public virtual extern void Show([MarshalAs(UnmanagedType.BStr)] ref string SeekWord, [MarshalAs(UnmanagedType.BStr)] ref string NewText, [MarshalAs(UnmanagedType.BStr)] ref string Language);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ParseUDParameters(ref int MacroID, [MarshalAs(UnmanagedType.BStr)] ref string sText);
    }
}
