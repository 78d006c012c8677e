/*
 * Declares managed wrappers for COM classes. Each class is bound by its Guid to a registered
 * coclass, so creating one with new activates that COM object. Every extern method has no managed
 * body and is forwarded by the runtime to the COM object, which keeps all the data; the wrappers
 * hold no managed state. Property values are read and written through get_/set_ pairs that share
 * one DispId. Most string arguments cross as BSTRs by reference in both directions, so callers
 * must pass variables and may find them changed on return.
 */
namespace SolvaRen
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Security;
    using System.Windows.Forms;

    /// <summary>
    /// ClassInterface None means no class interface is generated, so members are reached through
    /// _CDlgOpenHelp and CDlgOpenHelp. TypeLibType 2 is the FCanCreate flag, marking the coclass as
    /// creatable.
    /// </summary>
    [ComImport, TypeLibType((short)2), ClassInterface(ClassInterfaceType.None), Guid("4467CD98-CA71-48E6-93DA-02960B348A33")]
    public class CDlgOpenHelpClass : _CDlgOpenHelp, CDlgOpenHelp
    {
        /// <summary>
        /// The DispId is the identifier the COM object answers to for this member when it is called
        /// through IDispatch.
        /// </summary>
        [DispId(0x6003000B), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ShowHelp();
    }

    /// <summary>
    /// The values are not contiguous and not declared in numeric order: namespaces 110, classes 115
    /// (0x73), types 120, methods 130, fields 140. Code that compares depths must use the values,
    /// not the declaration position.
    /// </summary>
    [Guid("64A1C750-308E-4630-B2F7-2CE43AEA2F63")]
    public enum CEFP_MaxDepth
    {
        depthClasses = 0x73,
        depthFields = 140,
        depthMethods = 130,
        depthNamespaces = 110,
        depthTypes = 120
    }

    [TypeLibType((short)2), ComImport, ClassInterface(ClassInterfaceType.None), Guid("E9F74A3C-C244-4DC0-A0C4-36C9D2E939D5")]
    public class CFileClass : _CFile, CFile
    {
        /// <summary>
        /// NewFileName is marshaled in and out as a BSTR, so the COM side may rewrite the caller's
        /// variable before returning.
        /// </summary>
        [DispId(0x60030028), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Copy([In, Out, MarshalAs(UnmanagedType.BStr)] ref string NewFileName);
        /// <summary>
        /// get_Contents and set_Contents share DispId 0x68030025, which makes them the getter and
        /// setter of one Contents property. The returned BSTR is converted to a managed string.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030025)]
        public virtual extern string get_Contents();
        [DispId(0x60030027), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Init([In, Out, MarshalAs(UnmanagedType.BStr)] ref string PathFileName);
        /// <summary>
        /// The setter takes the new value by reference too, so it cannot be given a literal
        /// directly.
        /// </summary>
        [SpecialName, MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030025)]
        public virtual extern void set_Contents([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        /// <summary>
        /// Pairs with get_PathFileName through the shared DispId 0x68030021.
        /// </summary>
        [SpecialName, MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030021)]
        public virtual extern void set_PathFileName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030021)]
        public virtual extern string get_PathFileName();
        [DispId(0x60030029), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Delete();
        /// <summary>
        /// In COM interop signatures a bool crosses as a VARIANT_BOOL and is converted back to a
        /// managed bool.
        /// </summary>
        [DispId(0x6003002A), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool Exists();
        [DispId(0x6003002B), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool IdenticalWith([In, Out, MarshalAs(UnmanagedType.BStr)] ref string ReferenceFileName);
        [DispId(0x6003002C), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Move([In, Out, MarshalAs(UnmanagedType.BStr)] ref string NewFileName);
    }

    [Guid("E8FAE50D-6B7A-4BBB-8300-A13C31BF7B59"), ClassInterface(ClassInterfaceType.None), TypeLibType((short)2), ComImport]
    public class CFormRestoreClass : _CFormRestore, CFormRestore
    {
        /// <summary>
        /// UnmanagedType.Struct on an object return means the result arrives as a VARIANT and is
        /// unwrapped to whatever managed value it holds, so callers need to check its type.
        /// CenteredByDefault is true when it is omitted.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030012)]
        public virtual extern object Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettings, [Optional, DefaultParameterValue(true), In, Out] ref bool CenteredByDefault);
        /// <summary>
        /// The AppSettings getter and setter share DispId 0x68030011 and marshal the settings as a
        /// COM interface pointer.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [SpecialName, MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030011)]
        public virtual extern CAppSettings get_AppSettings();
        /// <summary>
        /// CenteredByDefault (0x68030010) and NeverStartMinimized (0x6803000E) are read here and
        /// written by the matching set_ methods below.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030010)]
        public virtual extern bool get_CenteredByDefault();
        [SpecialName, MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803000E)]
        public virtual extern bool get_NeverStartMinimized();
        /// <summary>
        /// FormObject is marshaled as IDispatch, so the object passed must support late binding. It
        /// is passed by reference and can be replaced on return.
        /// </summary>
        [DispId(0x60030013), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void GetPosition([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object FormObject);
        [DispId(0x60030014), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SavePosition([MarshalAs(UnmanagedType.IDispatch), Out, In] ref object FormObject);
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030011)]
        public virtual extern void set_AppSettings([In, Out, MarshalAs(UnmanagedType.Interface)] ref CAppSettings p0);
        /// <summary>
        /// Boolean setters take their value by reference, so they need a bool variable rather than
        /// a constant.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), SpecialName, DispId(0x68030010)]
        public virtual extern void set_CenteredByDefault([Out, In] ref bool p0);
        [SpecialName, DispId(0x6803000E), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_NeverStartMinimized([Out, In] ref bool p0);
    }

    [Guid("AEFF1B97-4584-4852-B0A8-6FD0E95180FD"), TypeLibType((short)2), ComImport, ClassInterface(ClassInterfaceType.None)]
    public class CFileVersionClass : _CFileVersion, CFileVersion
    {
        /// <summary>
        /// FileName is one property: its getter and setter share DispId 0x68030018.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x68030018), SpecialName, MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern string get_FileName();
        [DispId(0x6003001C), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Init([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);
        [SpecialName, MethodImpl(MethodImplOptions.InternalCall), DispId(0x68030018)]
        public virtual extern void set_FileName([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        /// <summary>
        /// BaseVersionAsText is required. CompareType falls back to eCompareType_FileVer when
        /// omitted, and the outcome comes back as an ECompareResult value rather than a bool.
        /// </summary>
        [DispId(0x6003001D), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern ECompareResult Compare([In, Out, MarshalAs(UnmanagedType.BStr)] ref string BaseVersionAsText, [Optional, DefaultParameterValue(ECompareType.eCompareType_FileVer), In, Out] ref ECompareType CompareType);
    }

    [Guid("13AECAD6-9D2A-4FE3-94DF-744448FAF107"), ClassInterface(ClassInterfaceType.None), TypeLibType((short)2), ComImport]
    public class CFileInfoClass : _CFileInfo, CFileInfo
    {
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030006)]
        public virtual extern bool FileExists([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sSource);
        /// <summary>
        /// Returns a 16-bit integer, not a bool, so callers have to test its numeric value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030007)]
        public virtual extern short IsFileReadOnly([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sSource);
        /// <summary>
        /// Attributes is passed by reference, so the COM side can write EFileAttributes into it
        /// alongside the bool result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030008)]
        public virtual extern bool GetFileAttributes([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName, [In, Out] ref EFileAttributes Attributes);
    }

    [Guid("E6F5212F-138B-44BE-8F9F-CEF0A01E190C"), ComImport, ClassInterface(ClassInterfaceType.None), TypeLibType((short)2)]
    public class CFileOpenSaveDialogClass : _CFileOpenSaveDialog, CFileOpenSaveDialog
    {
        /// <summary>
        /// Only Filter is required. A call with just a filter uses filter index 1, an empty initial
        /// directory, file name and title, owner handle 0, and ofnExplorer combined with
        /// ofnLongNames as the flags.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003002D)]
        public virtual extern void Init([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Filter, [In, Out, Optional, DefaultParameterValue((short)1)] ref short DefaultFilter, [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string InitialDir, [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string FileName, [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string DialogTitle, [In, Out, Optional, DefaultParameterValue(0)] ref int HWndOwner, [In, Out, Optional, DefaultParameterValue(EFileOpenSaveFlags.ofnExplorer | EFileOpenSaveFlags.ofnLongNames)] ref EFileOpenSaveFlags Flags);
        /// <summary>
        /// CenterDialog is one property whose setter and getter share DispId 0x6803002C.
        /// </summary>
        [SpecialName, MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803002C)]
        public virtual extern void set_CenterDialog([In, Out] ref bool p0);
        [SpecialName, MethodImpl(MethodImplOptions.InternalCall), DispId(0x6803002C)]
        public virtual extern bool get_CenterDialog();
        /// <summary>
        /// Index is a short that defaults to 1 when omitted, and the chosen name comes back as a
        /// BSTR.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x6003002E), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern string GetNextFileName([In, Out, Optional, DefaultParameterValue((short)1)] ref short Index);
        /// <summary>
        /// DialogType is passed by reference and the bool result is converted from the COM side's
        /// return value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003002F)]
        public virtual extern bool Show([In, Out] ref EDialogType DialogType);
    }

    [Guid("0A357287-72AA-4DDE-87FA-E52FA9BE9E22"), TypeLibType((short)2), ComImport, ClassInterface(ClassInterfaceType.None)]
    public class CDlgSaveAsClass : _CDlgSaveAs, CDlgSaveAs
    {
        /// <summary>
        /// Takes no arguments and returns nothing, so any outcome must be read from other members
        /// of the COM object.
        /// </summary>
        [DispId(0x60030029), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ShowSave();
    }

    /// <summary>
    /// Unlike the other classes here, these ref parameters carry no explicit In/Out attributes, so
    /// default by-reference marshaling (in and out) applies to the DTE, counts and labels.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), TypeLibType((short)2), Guid("3BCF5E23-A9DB-400F-941B-CD2FDA1DFBB1")]
    public class CEnvStatusBarClass : _CEnvStatusBar, CEnvStatusBar
    {
        /// <summary>
        /// Takes the DTE object, a maximum count and a label, where InitSimple below takes only the
        /// DTE.
        /// </summary>
        [DispId(0x6003000C), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, ref int Max, [MarshalAs(UnmanagedType.BStr)] ref string Label);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000D)]
        public virtual extern void InitSimple([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject);
        /// <summary>
        /// Increment passes a label along with the step, while IncrementOnly passes the step alone.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000E)]
        public virtual extern void Increment(ref int Step, [MarshalAs(UnmanagedType.BStr)] ref string Label);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003000F)]
        public virtual extern void IncrementOnly(ref int Step);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030010)]
        public virtual extern void SetText([MarshalAs(UnmanagedType.BStr)] ref string Text);
        /// <summary>
        /// Takes no arguments.
        /// </summary>
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Clear();
    }

    [Guid("891179A6-4361-4C73-A7F8-20AE86DA3F45"), ClassInterface(ClassInterfaceType.None), TypeLibType((short)2), ComImport]
    public class CEnvironmentClass : _CEnvironment, CEnvironment
    {
        /// <summary>
        /// Returns only a bool.
        /// </summary>
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool GetOSVersion();
        /// <summary>
        /// OS returns a BSTR that is converted to a managed string.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern string OS();
        /// <summary>
        /// Returns an int rather than a bool, so callers must compare its value instead of treating
        /// it as true or false.
        /// </summary>
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int IsAdministrator();
        [DispId(0x60030013), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool IsWin64Architecture();
    }

    /// <summary>
    /// TypeLibType 11 combines FAppObject (1), FCanCreate (2) and FPreDeclId (8), unlike the value
    /// 2 used by the other classes.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType((short)11), ComImport, Guid("B4941929-8096-4695-9DEE-B313763B40A6")]
    public class CDTESupportClass : _CDTESupport, CDTESupport
    {
        /// <summary>
        /// DocLanguage defaults to dlVBOrCsharpOrCpp and ShowMsgBox to false when omitted. Both are
        /// by reference, so the COM side can write back to them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030014)]
        public virtual extern bool IsProjLangOK([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Project oProject, [DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp), Optional, Out, In] ref EDocLanguage DocLanguage, [Optional, DefaultParameterValue(false), Out, In] ref bool ShowMsgBox);
        /// <summary>
        /// docX is passed by value and marshaled in only, whereas IsDocLangOK takes its document by
        /// reference.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60030015), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern string DocumentLanguage([MarshalAs(UnmanagedType.Interface), In] EnvDTE.Document docX, [DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp), Optional, Out, In] ref EDocLanguage DocLanguage, [DefaultParameterValue(false), Optional, In, Out] ref bool ShowMsgBox);
        [DispId(0x60030016), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool IsDocLangOK([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document oDocument, [Optional, DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp), Out, In] ref EDocLanguage DocLanguage, [DefaultParameterValue(false), Optional, Out, In] ref bool ShowMsgBox);
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(0x60030017), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern string LangLineCommentPrefix([Out, In, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document oDocument);
        /// <summary>
        /// doc is passed in by value, and the answer comes back as an EFileType value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030018)]
        public virtual extern EFileType FileType([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document doc);
        /// <summary>
        /// Both the text document and the edit point are passed by reference as interface pointers,
        /// and the result is returned as a MemberInfo.
        /// </summary>
        [DispId(0x60030019), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern MemberInfo GetMemberInfo([MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.TextDocument tdX, [MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.EditPoint epX);
        /// <summary>
        /// Takes only the DTE object, unlike GetMemberInfo, which receives a text document and an
        /// edit point explicitly.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001A)]
        public virtual extern MemberInfo GetCurrentMemberInfo([MarshalAs(UnmanagedType.Interface), In, Out] ref EnvDTE.DTE dteX);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001B)]
        public virtual extern ClassInfo GetCurrentClassInfo([Out, MarshalAs(UnmanagedType.Interface), In] ref EnvDTE.DTE dteX);
        /// <summary>
        /// Takes the same text document and edit point arguments as GetMemberInfo, but returns a
        /// ClassInfo.
        /// </summary>
        [DispId(0x6003001C), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern ClassInfo GetClassInfo([Out, In, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX, [MarshalAs(UnmanagedType.Interface), In, Out] ref EnvDTE.EditPoint epX);
        /// <summary>
        /// Scope is an int passed in by value, while dteX is passed by reference, and the count
        /// comes back as an int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003001D)]
        public virtual extern int MemberCount([In] int Scope, [MarshalAs(UnmanagedType.Interface), Out, In] ref EnvDTE.DTE dteX);
    }
}
