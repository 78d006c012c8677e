/*
 * Declares COM interop wrappers for system metrics, default fonts, temporary files, undo contexts
 * and window subclassing, plus the enums and structs their signatures use. The five ComImport
 * classes have no managed bodies. The runtime forwards each extern InternalCall member through COM
 * interop to the coclass whose CLSID is the class's Guid, so constructing one with new activates
 * that COM object. Arguments cross the boundary as their MarshalAs attributes say: strings as
 * BSTRs, objects as interface pointers, and [In, Out] ref values copied in and then back out. No
 * state is kept on the managed side; whatever these objects remember lives in the COM instance.
 */
namespace DraraRen {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using EnvDTE;
    using EnvDTE80;
    using stdole;





    /// <summary>
    /// Because ClassInterfaceType.None generates no class interface, callers reach the object
    /// through the implemented interfaces or these extern members. GetMetric takes its ESysMetric
    /// by ref with In and Out, so the caller must pass an assignable variable, and whatever the COM
    /// side leaves in it is copied back after the call.
    /// </summary>
    [GuidAttribute("69D91D6A-C68D-4FC0-99A5-6EF6C848F73F")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [ComImportAttribute()]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CSysMetricsClass : _CSysMetrics, CSysMetrics {
        
        // Methods
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030000)]
        public virtual extern int GetMetric([In, Out] ref ESysMetric nIndex);
    }

 

    /// <summary>
    /// GetDefaultFont sends the FontType by value and receives an interface pointer, which is
    /// wrapped as a stdole StdFont. The wrapper keeps a reference to the COM font until it is
    /// released or collected.
    /// </summary>
    [GuidAttribute("3698235C-12B2-4C96-B83C-2456AD9BD8BD")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [ComImportAttribute()]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CSystemFontsClass : _CSystemFonts, CSystemFonts {
        
        // Methods
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x60030000)]
        public virtual extern StdFont GetDefaultFont([In] FontType WhatFont);
    }

 

    /// <summary>
    /// Both Init strings travel as BSTRs by reference and carry optional defaults in metadata.
    /// Because they are ref, a C# caller normally supplies variables, and either string may come
    /// back rewritten. Nothing in this managed declaration makes GetTempFile or GetTempPath wait
    /// for Init.
    /// </summary>
    [GuidAttribute("6F1C07B9-DFB6-4E6A-A07D-6597AE5A1E04")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [ComImportAttribute()]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CTempFileClass : _CTempFile, CTempFile {
        
        // Methods
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030002)]
        public virtual extern void Init([MarshalAs(UnmanagedType.BStr)] [Optional, DefaultParameterValue("???")] [In, Out] ref string Prefix, [MarshalAs(UnmanagedType.BStr)] [Optional, DefaultParameterValue("")] [In, Out] ref string Path);
        /// <summary>
        /// Takes no arguments, so the returned string depends only on what the COM object already
        /// holds or looks up itself. The BSTR result is converted to a managed string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030003)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetTempFile();
        /// <summary>
        /// Like GetTempFile, this returns a BSTR converted to a managed string and sends nothing to
        /// the object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60030004)]
        public virtual extern string GetTempPath();
    }

 

    /// <summary>
    /// Init receives the DTE2 automation object by ref as an interface pointer, so the COM side
    /// holds a reference to the same automation root the caller uses.
    /// </summary>
    [GuidAttribute("C9C8C752-08D0-4ECA-9B50-02030237C9DF")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [ComImportAttribute()]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CUndoContextClass : _CUndoContext, CUndoContext {
        
        // Methods
        [DispId(0x60030004)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref DTE2 dteMain);
        
        /// <summary>
        /// Name goes as a BSTR by ref. Strict is optional with a default of true; for COM methods a
        /// bool is marshalled as VARIANT_BOOL by default, and both values are copied back after the
        /// call.
        /// </summary>
        [DispId(0x60030005)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void OpenContext([MarshalAs(UnmanagedType.BStr)] ref string Name, [In, Optional, Out, DefaultParameterValue(true)] ref bool Strict);
        /// <summary>
        /// Has no arguments and no result, so its only effect is on state inside the COM object.
        /// </summary>
        [DispId(0x60030006)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SetAborted();
        /// <summary>
        /// Like SetAborted, this carries nothing across the boundary; any effect is inside the COM
        /// object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030007)]
        public virtual extern void CloseContext();
        /// <summary>
        /// This read-only dispatch property puts its DispId on the property and InternalCall on the
        /// getter, so each read is a fresh COM call rather than a cached value.
        /// </summary>
        [DispId(0x60030008)]
        public virtual extern bool IsOpen { [MethodImpl(MethodImplOptions.InternalCall)] get; }
    }

 

    /// <summary>
    /// Sequential layout with Pack = 4 caps field alignment at four bytes. The native size is
    /// therefore 8 bytes in a 32-bit process (4-byte pointer plus 2-byte short, rounded up to 8)
    /// and 12 bytes in a 64-bit one (8 plus 2, rounded up to 12).
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 4), Guid("C2D34A24-F1BB-42A3-93C3-F3C21630AC2F")]
    public struct ClassInfo
    {
        /// <summary>
        /// Marshalled as an interface pointer, so native code sees a COM reference, not a managed
        /// object.
        /// </summary>
        [MarshalAs(UnmanagedType.Interface)]
        public CodeElement CodeElementObject;
        /// <summary>
        /// This is a 16-bit integer, not a C# bool, so callers compare it numerically.
        /// </summary>
        public short IsValid;
    }

 

    /// <summary>
    /// Every member is a distinct single bit, so combining with | gives an unambiguous mask. For
    /// example, ReturnOnlyFSDirs | UseNewUI is 1 | 0x40 = 65. Without FlagsAttribute, ToString on
    /// that value prints "65" rather than the names.
    /// </summary>
    [Guid("597DC0F2-8F4F-4DE9-AC6E-6BC7664263FA")]
    public enum EBrowseForFolderFlags
    {
        eBrowseForFolderFlag_BrowseForComputer = 0x1000,
        eBrowseForFolderFlag_BrowseForPrinter = 0x2000,
        eBrowseForFolderFlag_DontGoBelowDomain = 2,
        eBrowseForFolderFlag_EditBox = 0x10,
        eBrowseForFolderFlag_IncludeFiles = 0x4000,
        eBrowseForFolderFlag_ReturnFSAncestors = 8,
        eBrowseForFolderFlag_ReturnOnlyFSDirs = 1,
        eBrowseForFolderFlag_StatusText = 4,
        eBrowseForFolderFlag_UseNewUI = 0x40,
        eBrowseForFolderFlag_Validate = 0x20,
    }

 
    /// <summary>
    /// Unknown sits at 100, well apart from 0 to 2, so a test such as value &lt;=
    /// eCompareResult_Equal excludes it. Note that default(ECompareResult) is
    /// eCompareResult_BaseIsOlder (0), not Unknown.
    /// </summary>
    [Guid("D4009034-9FD2-4193-8602-519F12F94290")]
    public enum ECompareResult
    {
        eCompareResult_BaseIsOlder = 0,
        eCompareResult_BaseIsNewer = 1,
        eCompareResult_Equal = 2,
        eCompareResult_Unknown = 100,
    }

 
    [Guid("DE17EE4B-380B-4032-9AF3-E33C7B7E35A3")]
    public enum ECompareType
    {
        eCompareType_FileVer = 0,
        eCompareType_ProdVer = 1,
    }

 
    [Guid("561771CF-C15A-48C0-A2DB-8B47E8023726")]
    public enum EDialogType
    {
        eDialogType_OpenFile = 0,
        eDialogType_SaveFile = 1,
    }

 
    /// <summary>
    /// These values are not bit flags: dlVbOrCsharp (3) &amp; dlVb (0) gives 0, so membership
    /// cannot be tested with &amp;; compare for equality instead. LangNone is -1 so it cannot
    /// collide with any of the non-negative languages.
    /// </summary>
    [Guid("EFD3B658-CB9C-42D5-AF90-F51CC31106F6")]
    public enum EDocLanguage
    {
        dlVb = 0,
        dlCsharp = 1,
        dlCpp = 2,
        dlVbOrCsharp = 3,
        dlVBOrCsharpOrCpp = 4,
        LangNone = -1,
    }

 
    /// <summary>
    /// Members are declared alphabetically, but the values are what count: 0 to 9 plus 100 for
    /// Unknown. Casting any other int succeeds without error yet matches no name, and
    /// default(EDriverKind) is eDriverKind_Printer (0).
    /// </summary>
    [Guid("7EA1DB3D-2356-4C75-9DD5-8D3147228681")]
    public enum EDriverKind
    {
        eDriverKind_Comm = 9,
        eDriverKind_Display = 3,
        eDriverKind_Installable = 7,
        eDriverKind_Keyboard = 1,
        eDriverKind_Language = 2,
        eDriverKind_Mouse = 4,
        eDriverKind_Network = 5,
        eDriverKind_Printer = 0,
        eDriverKind_Sound = 8,
        eDriverKind_System = 6,
        eDriverKind_Unknown = 100,
    }

 
    /// <summary>
    /// In every multi-member EErr enum the codes are consecutive negative 32-bit values, and
    /// ComponentFailure is the largest. Here the range runs from InvalidAppName (-2147204483) up to
    /// ComponentFailure (-2147204476), eight codes. An int HResult can be compared with (int)value
    /// directly.
    /// </summary>
    [Guid("5C66CCD9-2371-483A-A3B9-3C74D013CF5C")]
    public enum EErrAppSettings
    {
        eErrAppSettings_ComponentFailure = -2147204476,
        eErrAppSettings_DeleteSettingFailure = -2147204478,
        eErrAppSettings_GetAllKeysFailure = -2147204477,
        eErrAppSettings_InvalidAppName = -2147204483,
        eErrAppSettings_InvalidCompanyName = -2147204482,
        eErrAppSettings_InvalidMainBranch = -2147204481,
        eErrAppSettings_InvalidRootKey = -2147204480,
        eErrAppSettings_SaveSettingFailure = -2147204479,
    }

 
    /// <summary>
    /// These are three consecutive codes, -2147204443 to -2147204441.
    /// </summary>
    [Guid("D22B4D9B-D343-4E3E-990A-0639915BD087")]
    public enum EErrBrowseForFolder
    {
        eErrBrowseForFolder_CantGetPath = -2147204443,
        eErrBrowseForFolder_ComponentFailure = -2147204441,
        eErrBrowseForFolder_InvalidWindowHandle = -2147204442,
    }

 
    [Guid("18936C6A-AD41-40A7-8958-CEC6966F41D2")]
    public enum EErrFile
    {
        /// <summary>
        /// There are seven consecutive codes, from NotInitialized (-2147204083) up to
        /// ComponentFailure (-2147204077).
        /// </summary>
        eErrFile_ComponentFailure = -2147204077,
        eErrFile_CopyFailed = -2147204080,
        eErrFile_DeleteFailed = -2147204078,
        eErrFile_FileNotFound = -2147204081,
        eErrFile_InvalidFileName = -2147204082,
        eErrFile_MoveFailed = -2147204079,
        eErrFile_NotInitialized = -2147204083,
    }

 
    [Guid("F27DCDD1-62DD-4D7B-9AD1-21889CD9AB0D")]
    public enum EErrFileOpenSaveDialog
    {
        eErrFileOpenSaveDialog_ComponentFailure = -2147204042,
        eErrFileOpenSaveDialog_InvalidWindowHandle = -2147204043,
    }

 
    /// <summary>
    /// In value order this runs NotInitialized -2147204003, FileNotFound -2147204002,
    /// VersionInfoNotFound -2147204001, InvalidCompareType -2147204000, then ComponentFailure
    /// -2147203999. The declared order here is not value order.
    /// </summary>
    [Guid("26BA9500-E7E0-47AE-8734-E88CF86F4BB0")]
    public enum EErrFileVersion
    {
        eErrFileVersion_ComponentFailure = -2147203999,
        eErrFileVersion_FileNotFound = -2147204002,
        eErrFileVersion_InvalidCompareType = -2147204000,
        eErrFileVersion_NotInitialized = -2147204003,
        eErrFileVersion_VersionInfoNotFound = -2147204001,
    }

 
    [Guid("927E5181-ADE4-4C6D-A4A8-A44B4EDFFF07")]
    public enum EErrFormRestore
    {
        eErrFormRestore_ComponentFailure = -2147203940,
        eErrFormRestore_InvalidAppSettingsObject = -2147203942,
        eErrFormRestore_InvalidKeyName = -2147203941,
        eErrFormRestore_NotInitialized = -2147203943,
    }

 
    /// <summary>
    /// These are six consecutive codes from InvalidWindowHandle (-2147203923) up to
    /// ComponentFailure (-2147203918).
    /// </summary>
    [Guid("0620978F-2EF5-4CB4-B081-43FE10B9827A")]
    public enum EErrFormSizeConstraint
    {
        eErrFormSizeConstraint_ComponentFailure = -2147203918,
        eErrFormSizeConstraint_InvalidMaxHeight = -2147203922,
        eErrFormSizeConstraint_InvalidMaxWidth = -2147203921,
        eErrFormSizeConstraint_InvalidMinHeight = -2147203920,
        eErrFormSizeConstraint_InvalidMinWidth = -2147203919,
        eErrFormSizeConstraint_InvalidWindowHandle = -2147203923,
    }

 
    [Guid("10571FDB-A91E-48B7-88C8-262D5DF34B4D")]
    public enum EErrHtmlHelp
    {
        eErrHtmlHelp_ComponentFailure = -2147204503,
    }

 
    [Guid("2430D327-3E3C-4236-B26A-1A87787D414F")]
    public enum EErrNull
    {
        eErrNull_ComponentFailure = -2147203623,
    }

 
    [Guid("91D56050-FECD-4ED6-AC55-00D51F1A9A5C")]
    public enum EErrRegistry
    {
        eErrRegistry_ComponentFailure = -2147203501,
        eErrRegistry_InvalidKeyName = -2147203503,
        eErrRegistry_InvalidValueName = -2147203502,
    }

 
    /// <summary>
    /// These are seven consecutive codes from InvalidAppSettings (-2147203443) to ComponentFailure
    /// (-2147203437).
    /// </summary>
    [Guid("E9AE395B-E9CA-4628-89A2-F9E40E9FA898")]
    public enum EErrSmartComboBox
    {
        eErrSmartComboBox_ComponentFailure = -2147203437,
        eErrSmartComboBox_InvalidAppSettings = -2147203443,
        eErrSmartComboBox_InvalidComboBox = -2147203442,
        eErrSmartComboBox_InvalidKeyName = -2147203440,
        eErrSmartComboBox_InvalidMaxCount = -2147203439,
        eErrSmartComboBox_NoPersistence = -2147203441,
        eErrSmartComboBox_NotInitialized = -2147203438,
    }

 
    [Guid("3B3FA3FB-CBA2-49E2-AD1D-8F7EF44AADC5")]
    public enum EErrSysMetrics
    {
        eErrSysMetrics_CannotGetMetric = -2147203243,
        eErrSysMetrics_ComponentFailure = -2147203242,
    }

 
    /// <summary>
    /// These are five consecutive codes from InvalidPrefix (-2147203203) to ComponentFailure
    /// (-2147203199).
    /// </summary>
    [Guid("7C178CE3-98DD-4184-B32C-F658177E2AB6")]
    public enum EErrTempFile
    {
        eErrTempFile_CannotGetTempFile = -2147203201,
        eErrTempFile_CannotGetTempPath = -2147203200,
        eErrTempFile_ComponentFailure = -2147203199,
        eErrTempFile_InvalidPath = -2147203202,
        eErrTempFile_InvalidPrefix = -2147203203,
    }

 
    /// <summary>
    /// Every member has a same-valued counterpart in EFileExAttributes, so casting through int
    /// between the two keeps its meaning. For example, HIDDEN | READONLY = 2 | 1 = 3 maps to
    /// eFileAttribute_Hidden | eFileAttribute_ReadOnly.
    /// </summary>
    [Guid("E5BDA8A5-174A-455B-B301-AE7E2DA78EA4")]
    public enum EFileAttributes
    {
        FILE_ATTRIBUTE_ARCHIVE = 0x20,
        FILE_ATTRIBUTE_COMPRESSED = 0x800,
        FILE_ATTRIBUTE_DIRECTORY = 0x10,
        FILE_ATTRIBUTE_ENCRYPTED = 0x4000,
        FILE_ATTRIBUTE_HIDDEN = 2,
        FILE_ATTRIBUTE_NORMAL = 0x80,
        FILE_ATTRIBUTE_OFFLINE = 0x1000,
        FILE_ATTRIBUTE_READONLY = 1,
        FILE_ATTRIBUTE_REPARSE_POINT = 0x400,
        FILE_ATTRIBUTE_SPARSE_FILE = 0x200,
        FILE_ATTRIBUTE_SYSTEM = 4,
        FILE_ATTRIBUTE_TEMPORARY = 0x100,
    }

 
    [Guid("F2E575CB-5556-4B23-AEAF-18D5B20ADE64")]
    public enum EFileExAttributes
    {
        eFileAttribute_Archive = 0x20,
        eFileAttribute_Compressed = 0x800,
        eFileAttribute_Directory = 0x10,
        eFileAttribute_Encrypted = 0x4000,
        eFileAttribute_Hidden = 2,
        eFileAttribute_Normal = 0x80,
        eFileAttribute_Offline = 0x1000,
        eFileAttribute_ReadOnly = 1,
        eFileAttribute_ReparsePoint = 0x400,
        eFileAttribute_SparseFile = 0x200,
        eFileAttribute_System = 4,
        eFileAttribute_Temporary = 0x100,
    }

 
    /// <summary>
    /// The low flags occupy bits 0x1 to 0x20, while Unknown is 0x1000. Masking with 0x3F therefore
    /// drops Unknown: Debug | Unknown = 0x1001, and 0x1001 &amp; 0x3F = 1.
    /// </summary>
    [Guid("1569DCB5-46C0-43A2-9531-017220DEB452")]
    public enum EFileFlags
    {
        eFileFlag_Debug = 1,
        eFileFlag_Info = 0x10,
        eFileFlag_Patched = 4,
        eFileFlag_Private = 8,
        eFileFlag_PreRel = 2,
        eFileFlag_Special = 0x20,
        eFileFlag_Unknown = 0x1000,
    }

 
    /// <summary>
    /// VxD (4) is declared after Unknown (100), so declared order does not match numeric order; any
    /// code that walks members should sort by value.
    /// </summary>
    [Guid("02FF7EAE-E7BB-4C0A-8F54-59531463A0C1")]
    public enum EFileKind
    {
        eFileKind_Application = 0,
        eFileKind_DLL = 1,
        eFileKind_Driver = 2,
        eFileKind_Font = 3,
        eFileKind_StaticLib = 5,
        eFileKind_Unknown = 100,
        eFileKind_VxD = 4,
    }

 
    /// <summary>
    /// All 22 members have a same-valued twin in EOpenFile, so values convert between the two
    /// through int. For example, HelpButton and OFN_SHOWHELP are both 0x10.
    /// </summary>
    [Guid("20E6D026-E32D-43BF-AD53-B643D3410C0B")]
    public enum EFileOpenSaveFlags
    {
        eFileOpenSaveFlag_AllowMultiselect = 0x200,
        eFileOpenSaveFlag_CreatePrompt = 0x2000,
        eFileOpenSaveFlag_Explorer = 0x80000,
        eFileOpenSaveFlag_ExtensionDifferent = 0x400,
        eFileOpenSaveFlag_EnableHook = 0x20,
        eFileOpenSaveFlag_EnableTemplate = 0x40,
        eFileOpenSaveFlag_EnableTemplateHandle = 0x80,
        eFileOpenSaveFlag_FileMustExist = 0x1000,
        eFileOpenSaveFlag_HelpButton = 0x10,
        eFileOpenSaveFlag_HideReadOnly = 4,
        eFileOpenSaveFlag_LongNames = 0x200000,
        eFileOpenSaveFlag_NoChangeDir = 8,
        eFileOpenSaveFlag_NoDereferenceLinks = 0x100000,
        eFileOpenSaveFlag_NoLongNames = 0x40000,
        eFileOpenSaveFlag_NoNetworkButton = 0x20000,
        eFileOpenSaveFlag_NoReadOnlyReturn = -32768,
        eFileOpenSaveFlag_NoTestFileCreate = 0x10000,
        eFileOpenSaveFlag_NoValidate = 0x100,
        eFileOpenSaveFlag_OverwritePrompt = 2,
        eFileOpenSaveFlag_PathMustExist = 0x800,
        eFileOpenSaveFlag_ReadOnly = 1,
        eFileOpenSaveFlag_ShareAware = 0x4000,
    }

 
    /// <summary>
    /// Because Unknown is 0, default(EFileType) and any field left unassigned read as
    /// EFile_Unknown.
    /// </summary>
    [Guid("1B9E92BB-D034-4CC9-B1C2-C86AD84ED670")]
    public enum EFileType
    {
        EFile_Basic = 1,
        EFile_CRelated = 4,
        EFile_CSharp = 2,
        EFile_DefStyle = 8,
        EFile_HTML = 3,
        EFile_Java = 5,
        EFile_ODL = 6,
        EFile_Resource = 7,
        EFile_Unknown = 0,
    }

 
    [Guid("722EC573-854B-4EA0-8C82-3C7DC7604EB0")]
    public enum EFontKind
    {
        eFontKind_Raster = 0,
        eFontKind_TrueType = 2,
        eFontKind_Unknown = 100,
        eFontKind_Vector = 1,
    }

 
    /// <summary>
    /// These values are read and written through ISubclassClass's MsgResponse accessors, and
    /// default(EMsgResponse) is eMsgResponse_Consume.
    /// </summary>
    [Guid("F7D9BAAF-15DF-4C87-8B1B-395A97574E84")]
    public enum EMsgResponse
    {
        eMsgResponse_Consume = 0,
        eMsgResponse_Postprocess = 1,
        eMsgResponse_Preprocess = 2,
    }

 
    [Guid("B0ED03AC-D61D-4FB8-BDFF-76D920F0C70A")]
    public enum EOpenFile
    {
        OFN_ALLOWMULTISELECT = 0x200,
        OFN_CREATEPROMPT = 0x2000,
        OFN_ENABLEHOOK = 0x20,
        OFN_ENABLETEMPLATE = 0x40,
        OFN_ENABLETEMPLATEHANDLE = 0x80,
        OFN_EXPLORER = 0x80000,
        OFN_EXTENSIONDIFFERENT = 0x400,
        OFN_FILEMUSTEXIST = 0x1000,
        OFN_HideReadOnly = 4,
        OFN_LongNames = 0x200000,
        OFN_NODEREFERENCELINKS = 0x100000,
        OFN_NOLONGNAMES = 0x40000,
        OFN_NONETWORKBUTTON = 0x20000,
        OFN_NOREADONLYRETURN = -32768,
        OFN_NOCHANGEDIR = 8,
        OFN_NOTESTFILECREATE = 0x10000,
        OFN_NOVALIDATE = 0x100,
        OFN_OVERWRITEPROMPT = 2,
        OFN_PathMustExist = 0x800,
        OFN_READONLY = 1,
        OFN_SHAREAWARE = 0x4000,
        OFN_SHOWHELP = 0x10,
    }

 
    /// <summary>
    /// All six values are negative and sit just above int.MinValue. ESettingsRoot reuses the
    /// CurrentUser (-2147483647) and LocalMachine (-2147483646) values, so a cast through int from
    /// ESettingsRoot lands on the matching ERegRoot member.
    /// </summary>
    [Guid("1F2AB13F-208E-4D89-911A-9F3DECA63046")]
    public enum ERegRoot
    {
        eRegRoot_HKeyClassesRoot = -2147483648,
        eRegRoot_HKeyCurrentConfig = -2147483643,
        eRegRoot_HKeyCurrentUser = -2147483647,
        eRegRoot_HKeyDynData = -2147483642,
        eRegRoot_HKeyLocalMachine = -2147483646,
        eRegRoot_HKeyUsers = -2147483645,
    }

 
    [Guid("B517AC9A-E6C6-45ED-BF56-C8AC878A5AB1")]
    public enum ERegValue
    {
        eRegValue_Binary = 3,
        eRegValue_DWord = 4,
        eRegValue_DWordBigEndian = 5,
        /// <summary>
        /// This shares the value 4 with eRegValue_DWord, so ToString or Enum.GetName on 4 may
        /// return either name; compare numerically instead.
        /// </summary>
        eRegValue_DWordLittleEndian = 4,
        eRegValue_ExpandSz = 2,
        eRegValue_FullResourceDescriptor = 9,
        eRegValue_Link = 6,
        eRegValue_MultiSz = 7,
        eRegValue_None = 0,
        eRegValue_ResourceList = 8,
        eRegValue_ResourceRequirementsList = 10,
        eRegValue_Sz = 1,
    }

 
    [Guid("4702C335-BC11-4EDC-90B0-BB48659C3B6D")]
    public enum ESettingsRoot
    {
        eSettingsRoot_HKeyCurrentUser = -2147483647,
        eSettingsRoot_HKeyLocalMachine = -2147483646,
    }

 
    /// <summary>
    /// HELP_CONTENTS and HELP_INDEX are both 3, and HELP_SETCONTENTS and HELP_SETINDEX are both 5.
    /// A switch cannot list both names of a pair as case labels, since that is a duplicate-case
    /// compile error.
    /// </summary>
    [Guid("118152B5-1331-4119-8885-33AD592BD3E7")]
    public enum EShowHelpCommands
    {
        HELP_COMMAND = 0x102,
        HELP_CONTENTS = 3,
        HELP_CONTEXT = 1,
        HELP_CONTEXTPOPUP = 8,
        HELP_FINDER = 11,
        HELP_FORCEFILE = 9,
        HELP_HELPONHELP = 4,
        HELP_INDEX = 3,
        HELP_KEY = 0x101,
        HELP_MULTIKEY = 0x201,
        HELP_PARTIALKEY = 0x105,
        HELP_QUIT = 2,
        HELP_SETCONTENTS = 5,
        HELP_SETINDEX = 5,
        HELP_SETWINPOS = 0x203,
    }

 
    /// <summary>
    /// These are the indices handed to CSysMetricsClass.GetMetric. They are declared
    /// alphabetically, but no two members share a value, so each number identifies exactly one
    /// name. default(ESysMetric) is eSysMetric_ScreenWidth (0).
    /// </summary>
    [Guid("9ED36D7E-007C-4F95-ABE7-C1C2856A6877")]
    public enum ESysMetric
    {
        eSysMetric_Arrange = 0x38,
        eSysMetric_BorderHeight = 6,
        eSysMetric_BorderPadding = 0x5c,
        eSysMetric_BorderWidth = 5,
        eSysMetric_CaptionHeight = 4,
        eSysMetric_CleanBoot = 0x43,
        eSysMetric_CursorHeight = 14,
        eSysMetric_CursorWidth = 13,
        eSysMetric_Debug = 0x16,
        eSysMetric_DBCSEnabled = 0x2a,
        eSysMetric_DlgFrameHeight = 8,
        eSysMetric_DlgFrameWidth = 7,
        eSysMetric_DoubleClkHeight = 0x25,
        eSysMetric_DoubleClkWidth = 0x24,
        eSysMetric_DragHeight = 0x45,
        eSysMetric_DragWidth = 0x44,
        eSysMetric_EdgeHeight = 0x2e,
        eSysMetric_EdgeWidth = 0x2d,
        eSysMetric_FrameHeight = 0x21,
        eSysMetric_FrameWidth = 0x20,
        eSysMetric_FullScreenHeight = 0x11,
        eSysMetric_FullScreenWidth = 0x10,
        eSysMetric_HScrollHeight = 3,
        eSysMetric_HScrollWidth = 0x15,
        eSysMetric_HThumbWidth = 10,
        eSysMetric_IconHeight = 12,
        eSysMetric_IconSpacingHoriz = 0x26,
        eSysMetric_IconSpacingVert = 0x27,
        eSysMetric_IconWidth = 11,
        eSysMetric_KanjiWindowHeight = 0x12,
        eSysMetric_MaximizedWindowHeight = 0x3e,
        eSysMetric_MaximizedWindowWidth = 0x3d,
        eSysMetric_MaxTrackHoriz = 0x3b,
        eSysMetric_MaxTrackVert = 60,
        eSysMetric_MenuDropAlignment = 40,
        eSysMetric_MenuHeight = 15,
        eSysMetric_MinimizedWindowHeight = 0x3a,
        eSysMetric_MinimizedWindowWidth = 0x39,
        eSysMetric_MinSpacingHoriz = 0x2f,
        eSysMetric_MinSpacingVert = 0x30,
        eSysMetric_MinTrackHeight = 0x23,
        eSysMetric_MinTrackWidth = 0x22,
        eSysMetric_MinWindowHeight = 0x1d,
        eSysMetric_MinWindowWidth = 0x1c,
        eSysMetric_Monitors = 80,
        eSysMetric_MouseButtons = 0x2b,
        eSysMetric_MousePresent = 0x13,
        eSysMetric_Network = 0x3f,
        eSysMetric_PenWindows = 0x29,
        eSysMetric_ScreenHeight = 1,
        eSysMetric_ScreenWidth = 0,
        eSysMetric_Secure = 0x2c,
        eSysMetric_SizeHeight = 0x1f,
        eSysMetric_SizeWidth = 30,
        eSysMetric_SmallCaptionButtonsHeight = 0x35,
        eSysMetric_SmallCaptionButtonsWidth = 0x34,
        eSysMetric_SmallCaptionHeight = 0x33,
        eSysMetric_SmallIconHeight = 50,
        eSysMetric_SmallIconWidth = 0x31,
        eSysMetric_SwapButton = 0x17,
        eSysMetric_VirtualScreenHeight = 0x4f,
        eSysMetric_VirtualScreenLeft = 0x4c,
        eSysMetric_VirtualScreenTop = 0x4d,
        eSysMetric_VirtualScreenWidth = 0x4e,
        eSysMetric_VScrollHeight = 20,
        eSysMetric_VScrollWidth = 2,
        eSysMetric_VThumbHeight = 9,
    }

 
    /// <summary>
    /// Unknown is 100, while default(ETargetOs) is eTargetOs_DosWin16 (0), so an unassigned field
    /// does not read as Unknown.
    /// </summary>
    [Guid("DE8B39EB-0FA3-4059-A6DC-EFABDDC10A8D")]
    public enum ETargetOs
    {
        eTargetOs_DosWin16 = 0,
        eTargetOs_DosWin32 = 1,
        eTargetOs_NtWin32 = 4,
        eTargetOs_Os216 = 2,
        eTargetOs_Os232 = 3,
        eTargetOs_Unknown = 100,
    }

 
    /// <summary>
    /// This is the argument to CSystemFontsClass.GetDefaultFont. The values run 0 to 5 with
    /// FontMessage at 0, so default(FontType) is FontMessage.
    /// </summary>
    [Guid("4DDEB0A9-E27B-42EA-9EC5-BEF731C08923")]
    public enum FontType
    {
        FontCaption = 1,
        FontIcon = 5,
        FontMenu = 2,
        FontMessage = 0,
        FontSmallCaption = 3,
        FontStatus = 4,
    }

 

    /// <summary>
    /// get_MsgResponse and set_MsgResponse carry the same DispId and SpecialName, which makes them
    /// the get and put halves of one dispatch property. C# still sees them as two plain methods, so
    /// callers invoke them by name.
    /// </summary>
    [ComImportAttribute(), GuidAttribute("2D901EF9-2976-45AC-B258-50ECF2382067")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    public class ISubclassClass : _ISubclass, ISubclass {
        
        // Methods
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x68030000)]
        [SpecialName]
        public virtual extern EMsgResponse get_MsgResponse();
        /// <summary>
        /// The new value is passed by ref with In and Out, so the caller must supply a variable,
        /// and that variable may be updated on return.
        /// </summary>
        [DispId(0x68030000)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        public virtual extern void set_MsgResponse([In, Out] ref EMsgResponse p0);
        /// <summary>
        /// All four arguments go by value as 32-bit ints, and the int result is handed straight
        /// back to the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030001)]
        public virtual extern int WindowProc([In] int hwnd, [In] int MessageValue, [In] int wParam, [In] int lParam);
    }

 
    /// <summary>
    /// This uses the same packing as ClassInfo. The interface pointer is followed by two adjacent
    /// 16-bit fields, giving 8 bytes in a 32-bit process and 12 in a 64-bit one.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 4), Guid("A5C102EB-0745-4F10-84FE-CAE1733F1C10")]
    public struct MemberInfo
    {
        [MarshalAs(UnmanagedType.Interface)]
        public CodeElement CodeElementObject;
        /// <summary>
        /// Like IsValid, this is a 16-bit integer, not a C# bool, so it is tested numerically.
        /// </summary>
        public short IsPropertyAccessor;
        public short IsValid;
    }

 
    /// <summary>
    /// The digit in each name equals its value, 0 to 6, so keep the two in step if members change.
    /// A test such as value &lt;= Scope4_EntireSolution covers 0 to 4 but excludes CurrentClass (5)
    /// and CurrentSolFolder (6).
    /// </summary>
    [Guid("03BEF8D7-CA21-4B08-B810-6A351802BCB3")]
    public enum ScopeCombo
    {
        Scope0_CurrentMember = 0,
        Scope1_CurrentDocument = 1,
        Scope2_AllOpenDocuments = 2,
        Scope3_CurrentProject = 3,
        Scope4_EntireSolution = 4,
        Scope5_CurrentClass = 5,
        Scope6_CurrentSolFolder = 6,
    }
}
