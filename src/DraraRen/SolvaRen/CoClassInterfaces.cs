namespace SolvaRen
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Default interface of CDTESupportClass, written from the members that class declares (the same
    /// DispIds and marshalling); its IID is not in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("BD37E620-F1FA-40B8-9D84-FAE52658680F")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CDTESupport
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030014)]
        bool IsProjLangOK([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Project oProject, [DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp), Optional, Out, In] ref EDocLanguage DocLanguage, [Optional, DefaultParameterValue(false), Out, In] ref bool ShowMsgBox);

        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60030015), MethodImpl(MethodImplOptions.InternalCall)]
        string DocumentLanguage([MarshalAs(UnmanagedType.Interface), In] EnvDTE.Document docX, [DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp), Optional, Out, In] ref EDocLanguage DocLanguage, [DefaultParameterValue(false), Optional, In, Out] ref bool ShowMsgBox);
        [DispId(0x60030016), MethodImpl(MethodImplOptions.InternalCall)]
        bool IsDocLangOK([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document oDocument, [Optional, DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp), Out, In] ref EDocLanguage DocLanguage, [DefaultParameterValue(false), Optional, Out, In] ref bool ShowMsgBox);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60030017), MethodImpl(MethodImplOptions.InternalCall)]
        string LangLineCommentPrefix([Out, In, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document oDocument);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030018)]
        EFileType FileType([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document doc);
        [DispId(0x60030019), MethodImpl(MethodImplOptions.InternalCall)]
        MemberInfo GetMemberInfo([MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.TextDocument tdX, [MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.EditPoint epX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001A)]
        MemberInfo GetCurrentMemberInfo([MarshalAs(UnmanagedType.Interface), In, Out] ref EnvDTE.DTE dteX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001B)]
        ClassInfo GetCurrentClassInfo([Out, MarshalAs(UnmanagedType.Interface), In] ref EnvDTE.DTE dteX);
        [DispId(0x6003001C), MethodImpl(MethodImplOptions.InternalCall)]
        ClassInfo GetClassInfo([Out, In, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX, [MarshalAs(UnmanagedType.Interface), In, Out] ref EnvDTE.EditPoint epX);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001D)]
        int MemberCount([In] int Scope, [MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.DTE dteX);
    }

    /// <summary>
    /// Default interface of CDlgOpenHelpClass; its callers use none of its members. Its IID is not
    /// in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("810147E4-B56C-42B7-8CE8-609D45E4F186")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CDlgOpenHelp
    {
    }

    /// <summary>
    /// Default interface of CDlgSaveAsClass; its callers use none of its members. Its IID is not
    /// in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("1664B658-48BF-4713-B273-659046CBE4CE")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CDlgSaveAs
    {
    }

    /// <summary>
    /// Default interface of CEnvStatusBarClass, written from the members that class declares (the same
    /// DispIds and marshalling); its IID is not in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("3862F943-9EB4-4BFF-9F71-EF9F4559DA05")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CEnvStatusBar
    {
        [DispId(0x6003000C), MethodImpl(MethodImplOptions.InternalCall)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, ref int Max, [MarshalAs(UnmanagedType.BStr)] ref string Label);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000D)]
        void InitSimple([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject);

        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000E)]
        void Increment(ref int Step, [MarshalAs(UnmanagedType.BStr)] ref string Label);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000F)]
        void IncrementOnly(ref int Step);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        void SetText([MarshalAs(UnmanagedType.BStr)] ref string Text);
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall)]
        void Clear();
    }

    /// <summary>
    /// Default interface of CEnvironmentClass; its callers use none of its members. Its IID is not
    /// in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("D62C1F78-14FF-4648-9815-BEDF4096414D")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CEnvironment
    {
    }

    /// <summary>
    /// Default interface of CFileClass; its callers use none of its members. Its IID is not
    /// in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("BC1618ED-BC8D-4B68-9786-640FA1BDC918")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CFile
    {
    }

    /// <summary>
    /// Default interface of CFileInfoClass; its callers use none of its members. Its IID is not
    /// in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("FB0ABF04-7F68-4BFF-9CFE-E466195D8DF5")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CFileInfo
    {
    }

    /// <summary>
    /// Default interface of CFileOpenSaveDialogClass; its callers use none of its members. Its IID is not
    /// in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("434F1ADB-2D3F-433E-B916-DC34274A5C27")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CFileOpenSaveDialog
    {
    }

    /// <summary>
    /// Default interface of CFileVersionClass; its callers use none of its members. Its IID is not
    /// in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("2043EC97-C0DC-4142-B0D9-5CD1552474BC")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CFileVersion
    {
    }

    /// <summary>
    /// Default interface of CFormRestoreClass; its callers use none of its members. Its IID is not
    /// in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("0D5B8E04-BD59-403B-9467-CB1080617CD5")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CFormRestore
    {
    }

    [ComImport, Guid("BD37E620-F1FA-40B8-9D84-FAE52658680F"), CoClass(typeof(CDTESupportClass))]
    public interface CDTESupport : _CDTESupport
    {
    }

    [ComImport, Guid("810147E4-B56C-42B7-8CE8-609D45E4F186"), CoClass(typeof(CDlgOpenHelpClass))]
    public interface CDlgOpenHelp : _CDlgOpenHelp
    {
    }

    [ComImport, Guid("1664B658-48BF-4713-B273-659046CBE4CE"), CoClass(typeof(CDlgSaveAsClass))]
    public interface CDlgSaveAs : _CDlgSaveAs
    {
    }

    [ComImport, Guid("3862F943-9EB4-4BFF-9F71-EF9F4559DA05"), CoClass(typeof(CEnvStatusBarClass))]
    public interface CEnvStatusBar : _CEnvStatusBar
    {
    }

    [ComImport, Guid("D62C1F78-14FF-4648-9815-BEDF4096414D"), CoClass(typeof(CEnvironmentClass))]
    public interface CEnvironment : _CEnvironment
    {
    }

    [ComImport, Guid("BC1618ED-BC8D-4B68-9786-640FA1BDC918"), CoClass(typeof(CFileClass))]
    public interface CFile : _CFile
    {
    }

    [ComImport, Guid("FB0ABF04-7F68-4BFF-9CFE-E466195D8DF5"), CoClass(typeof(CFileInfoClass))]
    public interface CFileInfo : _CFileInfo
    {
    }

    [ComImport, Guid("434F1ADB-2D3F-433E-B916-DC34274A5C27"), CoClass(typeof(CFileOpenSaveDialogClass))]
    public interface CFileOpenSaveDialog : _CFileOpenSaveDialog
    {
    }

    [ComImport, Guid("2043EC97-C0DC-4142-B0D9-5CD1552474BC"), CoClass(typeof(CFileVersionClass))]
    public interface CFileVersion : _CFileVersion
    {
    }

    [ComImport, Guid("0D5B8E04-BD59-403B-9467-CB1080617CD5"), CoClass(typeof(CFormRestoreClass))]
    public interface CFormRestore : _CFormRestore
    {
    }

    [ComImport, Guid("509E7BF7-24B5-4ED1-B4D4-0285586B00C3"), CoClass(typeof(CFormSizeConstraintClass))]
    public interface CFormSizeConstraint : _CFormSizeConstraint, _ISubclass
    {
    }

    [ComImport, Guid("42B9895A-13B7-456A-998B-6F536441FF1D"), CoClass(typeof(CGridExPPreviewClass))]
    public interface CGridExPPreview : _CGridExPPreview
    {
    }

    [ComImport, Guid("E07D2FCD-813F-466B-AC4D-920A1A4DE154"), CoClass(typeof(CGridExSupportClass))]
    public interface CGridExSupport : _CGridExSupport
    {
    }

    [ComImport, Guid("F64BEE3F-9249-4A9C-A4F6-BAA57FC2E98B"), CoClass(typeof(CHtmlHelpClass))]
    public interface CHtmlHelp : _CHtmlHelp
    {
    }

    [ComImport, Guid("DE6BBEF9-8365-4AB1-9F4D-9E962C958386"), CoClass(typeof(CMCPBuffersClass))]
    public interface CMCPBuffers : _CMCPBuffers
    {
    }

    [ComImport, Guid("8060806C-6A28-49E9-B8D6-BC3233FBE8DD"), CoClass(typeof(CMultiMonitorsClass))]
    public interface CMultiMonitors : _CMultiMonitors
    {
    }

    [ComImport, Guid("8D6F87FC-D005-4069-9109-AF9A0196468A"), CoClass(typeof(CNullClass))]
    public interface CNull : _CNull
    {
    }

    [ComImport, Guid("986B1AB9-DF70-4983-B5D5-812023AD81E9"), CoClass(typeof(COpenDocumentsClass))]
    public interface COpenDocuments : _COpenDocuments, System.Collections.IEnumerable
    {
    }

    [ComImport, Guid("E1455418-3910-4655-BA91-33BEF83DD79A"), CoClass(typeof(CSuppGlobalClass))]
    public interface CSuppGlobal : _CSuppGlobal
    {
    }

    [ComImport, Guid("0664DBBE-337E-45DB-8297-EDB3BF6E0ED5"), CoClass(typeof(CSysMetricsClass))]
    public interface CSysMetrics : _CSysMetrics
    {
    }

    [ComImport, Guid("48EB8201-8696-4171-902B-26C0A67E1E73"), CoClass(typeof(CSystemFontsClass))]
    public interface CSystemFonts : _CSystemFonts
    {
    }

    [ComImport, Guid("3B327E40-45B6-4A40-ABCB-7B18DD3FFDEC"), CoClass(typeof(CTempFileClass))]
    public interface CTempFile : _CTempFile
    {
    }

    [ComImport, Guid("0CF5E50A-8550-422D-ADAE-66CF0339C129"), CoClass(typeof(CUndoContextClass))]
    public interface CUndoContext : _CUndoContext
    {
    }
}
