/*
 * Declares COM types of the support library: default interfaces carrying the members of their
 * classes, coclass interfaces that let new on an interface name create the matching class, and the
 * event interfaces and partial members for the code engine and the code window handler. Every
 * member is an extern InternalCall, so the runtime marshals the arguments (string as BSTR, object
 * as VARIANT, decimal as CY) and forwards each call to the COM object. Early-bound calls through
 * these interfaces use vtable slots in declaration order, while late-bound calls use the DispIds,
 * so the member order and the DispIds must both match the component. Handlers added to events on
 * the coclass interfaces go through the provider types named in ComEventInterface.
 */
namespace CyvaTor
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Default interface of CCodeElsClass, written from the members that class declares (the same
    /// DispIds and marshalling); its IID is not in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("57BACF8F-58CD-4442-89B9-5EC558C61E58")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CCodeEls
    {
        /// <summary>
        /// cCoItem goes by reference as an interface pointer, so the component may replace the
        /// caller's variable. varKey is an optional VARIANT; when it is left out, the C# compiler
        /// passes Type.Missing.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        void Add([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref CCodeEl cCoItem, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] object varKey);
        /// <summary>
        /// Takes the same arguments as Add under the next DispId; where the element goes is decided
        /// by the component.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        void Insert([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref CCodeEl cCoItem, [In] [Optional] [MarshalAs(UnmanagedType.Struct)] object varKey);
        /// <summary>
        /// varIndex is a VARIANT, so a number or a string can be passed; how the value is read is
        /// up to the component.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        void Remove([In] [MarshalAs(UnmanagedType.Struct)] object varIndex);

        /// <summary>
        /// DispId 0 makes Item the default member, so late-bound callers can index the collection
        /// without naming Item.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CCodeEl Item([In] [MarshalAs(UnmanagedType.Struct)] object varIndex);

        /// <summary>
        /// The EnvDTE.CodeElement goes in as an interface pointer. A CCodeEl pointer comes back
        /// wrapped by the runtime, and a null pointer reaches the caller as null.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CCodeEl GetElementByCodeElement([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.CodeElement ceX);

        /// <summary>
        /// The component's VARIANT_BOOL result arrives as a C# bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        bool Exists([In] [MarshalAs(UnmanagedType.Struct)] object varIndex);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809351)]
        void Clear();

        /// <summary>
        /// DispId -4 marks the enumerator member. The custom marshaler wraps the component's
        /// IEnumVARIANT as an IEnumerator, and CCodeEls also extends IEnumerable, so foreach over a
        /// CCodeEls works. The marshaler is named by its assembly-qualified type, which must load
        /// at run time.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        System.Collections.IEnumerator GetEnumerator();
    }

    /// <summary>
    /// Default interface of CCodeEngineClass: the engine interface that CCodeEngine___v0 to ___v5
    /// declare (the same members, Suspended with them), under the name the class and its callers use.
    /// </summary>
    [ComImport, Guid("FCC0BDC5-5E14-467F-B703-E478CA09AB4C")]
    public interface _CCodeEngine : CCodeEngine___v5
    {
    }

    /// <summary>
    /// Default interface of CCodeWndHandlerClass, written from the members that class declares (the same
    /// DispIds and marshalling); its IID is not in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("A9EEA067-B5F8-43A7-8448-DA7507498250")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CCodeWndHandler
    {
        /// <summary>
        /// oDTE goes by reference, so the component may write a different object back into the
        /// caller's variable.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE oDTE);

        /// <summary>
        /// Takes no arguments and returns nothing; any cleanup it does happens inside the
        /// component.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        void Shutdown();
    }

    /// <summary>
    /// Default interface of CDTESupportClass, written from the members that class declares (the same
    /// DispIds and marshalling); its IID is not in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("1E47F21E-6D9D-4E47-A121-130B2430A683")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CDTESupport
    {
        /// <summary>
        /// DocLanguage and ShowMsgBox are optional by-reference values. When omitted, they default
        /// to EDocLanguage.dlVBOrCsharpOrCpp and false, and the component may write back into
        /// either one.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        bool IsProjLangOK([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Project oProject, [Optional, In, Out, DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp)] ref EDocLanguage DocLanguage, [In, Out, Optional, DefaultParameterValue(false)] ref bool ShowMsgBox);

        /// <summary>
        /// oDocument carries no In or Out flags, but as a ref parameter it is still marshalled both
        /// ways, as in IsProjLangOK.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        bool IsDocLangOK([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document oDocument, [Optional, In, Out, DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp)] ref EDocLanguage DocLanguage, [In, Out, Optional, DefaultParameterValue(false)] ref bool ShowMsgBox);

        /// <summary>
        /// docX goes by value, so the caller's variable is never replaced. The BSTR result is
        /// converted to a string, and the two trailing options keep the defaults of IsProjLangOK.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809346)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string DocumentLanguage([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document docX, [Optional, In, Out, DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp)] ref EDocLanguage DocLanguage, [In, Out, Optional, DefaultParameterValue(false)] ref bool ShowMsgBox);

        /// <summary>
        /// The document goes by reference and the prefix comes back as a BSTR turned into a string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string LangLineCommentPrefix([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document oDocument);

        /// <summary>
        /// The result is the component's integer, read as an EFileType value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809348)]
        EFileType FileType([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document doc);

        /// <summary>
        /// Works from the text document and edit point the caller passes, both by reference.
        /// GetCurrentMemberInfo below takes only the DTE.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        MemberInfo GetMemberInfo([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX, [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.EditPoint epX);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809350)]
        MemberInfo GetCurrentMemberInfo([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE dteX);

        /// <summary>
        /// Like GetCurrentMemberInfo, this works from the DTE alone; GetClassInfo takes a text
        /// document and edit point instead.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809351)]
        ClassInfo GetCurrentClassInfo([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE dteX);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809352)]
        ClassInfo GetClassInfo([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX, [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.EditPoint epX);

        /// <summary>
        /// Scope is a plain int passed by value; the values it accepts are defined by the
        /// component.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809353)]
        int MemberCount([In] int Scope, [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE dteX);
    }

    /// <summary>
    /// Default interface of CDlgOpenHelpClass; its callers use none of its members. Its IID is not
    /// in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("CEEC4F75-15BE-421C-95AF-955360D23830")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CDlgOpenHelp
    {
    }

    /// <summary>
    /// Default interface of CDlgSaveAsClass; its callers use none of its members. Its IID is not
    /// in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("84D26C64-E9C1-4F80-977A-EDFA78D1E899")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CDlgSaveAs
    {
    }

    /// <summary>
    /// Default interface of CEnvStatusBarClass, written from the members that class declares (the same
    /// DispIds and marshalling); its IID is not in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("110C29DA-4635-4544-93D9-400071D4FE4B")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CEnvStatusBar
    {
        /// <summary>
        /// Max and Label are optional by-reference values that default to 0 and "" when omitted.
        /// InitSimple below takes the DTE alone.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [Optional, DefaultParameterValue(0)] ref int Max, [Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string Label);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        void InitSimple([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject);

        /// <summary>
        /// Step and Label both go by reference, so the component may change either one in the
        /// caller.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809346)]
        void Increment([In, Out] ref int Step, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Label);

        /// <summary>
        /// Takes the step alone, with no label; the step is still by reference.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        void IncrementOnly(ref int Step);

        /// <summary>
        /// Text goes by reference as a BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809348)]
        void SetText([MarshalAs(UnmanagedType.BStr)] ref string Text);

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        void Clear();
    }

    /// <summary>
    /// Default interface of CEnvironmentClass; its callers use none of its members. Its IID is not
    /// in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("3B477954-A069-4DC4-8673-8AD09716B072")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CEnvironment
    {
    }

    /// <summary>
    /// Default interface of CNullClass, written from the members that class declares (the same
    /// DispIds and marshalling); its IID is not in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("79CDB431-7BEC-46D7-B3DC-0CC63DE71538")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CNull
    {
        /// <summary>
        /// Value and Default are both by-reference VARIANTs, and the result is a VARIANT turned
        /// into an object. The typed variants below keep Value as a VARIANT but give Default and
        /// the result a fixed type.
        /// </summary>
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object NVL([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object Default);

        /// <summary>
        /// In each typed variant, Default is optional with the DefaultParameterValue shown, which a
        /// C# caller gets when it omits the argument; here that is false.
        /// </summary>
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool NVLBool([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(false)] ref bool Default);

        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        byte NVLByte([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue((byte)0)] ref byte Default);

        /// <summary>
        /// Currency marshalling converts between decimal and CY, a 64-bit integer scaled by 10,000.
        /// A decimal beyond about ±922 trillion overflows the conversion, and digits past the
        /// fourth decimal place are not kept. DecimalConstant(4, 0, 0, 0, 0) makes the omitted
        /// default zero at scale 4.
        /// </summary>
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Currency)]
        decimal NVLCur([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, MarshalAs(UnmanagedType.Currency), DecimalConstant(4, 0, 0U, 0U, 0U)] ref decimal Default);

        /// <summary>
        /// Unlike the other typed variants, Default is not optional here, so callers must always
        /// pass one. DateTime is marshalled as the COM DATE, a double day count.
        /// </summary>
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        DateTime NVLDate([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out] ref DateTime Default);

        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        double NVLDbl([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(0d)] ref double Default);

        /// <summary>
        /// NVLInt returns a 16-bit short and NVLLng a 32-bit int, so choose the one with the width
        /// the caller needs.
        /// </summary>
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short NVLInt([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue((short)0)] ref short Default);

        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int NVLLng([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(0)] ref int Default);

        /// <summary>
        /// NVLSng returns a 32-bit float and NVLDbl a 64-bit double; both default to zero when
        /// Default is omitted.
        /// </summary>
        [DispId(1610809352)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        float NVLSng([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, DefaultParameterValue(0f)] ref float Default);

        /// <summary>
        /// The result is a BSTR turned into a string, and an omitted Default is passed as "".
        /// </summary>
        [DispId(1610809353)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string NVLStr([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Value, [In, Out, Optional, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")] ref string Default);
    }

    /// <summary>
    /// Default interface of COpenDocumentsClass, written from the members that class declares (the same
    /// DispIds and marshalling); its IID is not in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("688413E1-74A7-4E8C-8924-7DF5BAC80B75")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _COpenDocuments
    {
        /// <summary>
        /// Item goes by reference as an interface pointer. Key is an optional by-reference VARIANT,
        /// so when it is omitted the compiler supplies a Missing value.
        /// </summary>
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Add([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem Item, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object Key);

        /// <summary>
        /// Here Index is a by-reference VARIANT, while the CCodeEls members take their index by
        /// value.
        /// </summary>
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Remove([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Index);

        /// <summary>
        /// Returns the EnvDTE.ProjectItem the component finds for Index, wrapped by the runtime.
        /// </summary>
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.ProjectItem Item([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Index);

        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Clear();

        /// <summary>
        /// The count is exposed as a read-only property with a getter only.
        /// </summary>
        [DispId(1610809345)]
        int Count { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }

        /// <summary>
        /// Uses the same enumerator pattern as CCodeEls. The marshaler's name is split across
        /// joined literals, but it forms one assembly-qualified name.
        /// </summary>
        [DispId(-4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, " +
            "CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50" +
            "a3a")]
        System.Collections.IEnumerator GetEnumerator();

        /// <summary>
        /// OperationName is optional and defaults to "" when omitted.
        /// </summary>
        [DispId(1610809350)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Show([Optional, MarshalAs(UnmanagedType.BStr), DefaultParameterValue("")] ref string OperationName);
    }

    /// <summary>
    /// Default interface of COutputPaneClass, written from the members that class declares (the same
    /// DispIds and marshalling); its IID is not in the files, so the GUID is new.
    /// </summary>
    [ComImport, Guid("8F17715D-47E0-46E8-AD9C-6C517F44A83C")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _COutputPane
    {
        /// <summary>
        /// Of this interface's members, only Init takes the DTE, and it takes it by reference.
        /// </summary>
        [DispId(1610809345)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject);

        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Activate();

        /// <summary>
        /// DontActivate defaults to false when omitted; sText goes by reference as a BSTR.
        /// </summary>
        [DispId(1610809347)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AddLine([MarshalAs(UnmanagedType.BStr)] ref string sText, [In, Out, Optional, DefaultParameterValue(false)] ref bool DontActivate);

        /// <summary>
        /// Takes the same arguments as AddLine under its own DispId.
        /// </summary>
        [DispId(1610809348)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AddTitle([MarshalAs(UnmanagedType.BStr)] ref string sText, [In, Out, Optional, DefaultParameterValue(false)] ref bool DontActivate);

        /// <summary>
        /// Takes only the optional DontActivate flag.
        /// </summary>
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void AddSpace([In, Out, Optional, DefaultParameterValue(false)] ref bool DontActivate);
    }

    /// <summary>
    /// Shares its GUID with _CCodeEls. The CoClass attribute lets new CCodeEls() create
    /// CCodeElsClass, and the IEnumerable base lets foreach reach the DispId -4 enumerator.
    /// </summary>
    [ComImport, Guid("57BACF8F-58CD-4442-89B9-5EC558C61E58"), CoClass(typeof(CCodeElsClass))]
    public interface CCodeEls : _CCodeEls, System.Collections.IEnumerable
    {
    }

    /// <summary>
    /// Joins the engine interface with __CCodeEngine_Event, so handlers can be added to the
    /// engine's events on a CCodeEngine reference. new CCodeEngine() creates CCodeEngineClass.
    /// </summary>
    [ComImport, Guid("FCC0BDC5-5E14-467F-B703-E478CA09AB4C"), CoClass(typeof(CCodeEngineClass))]
    public interface CCodeEngine : _CCodeEngine, __CCodeEngine_Event
    {
    }

    /// <summary>
    /// Works like CCodeEngine: the event interface base lets handlers for the code window messages
    /// be added on a CCodeWndHandler reference.
    /// </summary>
    [ComImport, Guid("A9EEA067-B5F8-43A7-8448-DA7507498250"), CoClass(typeof(CCodeWndHandlerClass))]
    public interface CCodeWndHandler : _CCodeWndHandler, __CCodeWndHandler_Event
    {
    }

    /// <summary>
    /// Like the coclass interfaces that follow, it adds no members. Its CoClass attribute names the
    /// class that new on this interface creates, under the GUID given here.
    /// </summary>
    [ComImport, Guid("1E47F21E-6D9D-4E47-A121-130B2430A683"), CoClass(typeof(CDTESupportClass))]
    public interface CDTESupport : _CDTESupport
    {
    }

    [ComImport, Guid("CEEC4F75-15BE-421C-95AF-955360D23830"), CoClass(typeof(CDlgOpenHelpClass))]
    public interface CDlgOpenHelp : _CDlgOpenHelp
    {
    }

    [ComImport, Guid("84D26C64-E9C1-4F80-977A-EDFA78D1E899"), CoClass(typeof(CDlgSaveAsClass))]
    public interface CDlgSaveAs : _CDlgSaveAs
    {
    }

    [ComImport, Guid("110C29DA-4635-4544-93D9-400071D4FE4B"), CoClass(typeof(CEnvStatusBarClass))]
    public interface CEnvStatusBar : _CEnvStatusBar
    {
    }

    [ComImport, Guid("3B477954-A069-4DC4-8673-8AD09716B072"), CoClass(typeof(CEnvironmentClass))]
    public interface CEnvironment : _CEnvironment
    {
    }

    /// <summary>
    /// The CoClass attribute lets new CHtmlHelp() create CHtmlHelpClass; the same link holds for
    /// each coclass interface down to CUndoContext.
    /// </summary>
    [ComImport, Guid("9662C5B7-1C19-43C8-A6B1-9C76EF582959"), CoClass(typeof(CHtmlHelpClass))]
    public interface CHtmlHelp : _CHtmlHelp
    {
    }

    [ComImport, Guid("8EDB5A12-6ECF-4423-8477-F91FB52306B9"), CoClass(typeof(CMCPBuffersClass))]
    public interface CMCPBuffers : _CMCPBuffers
    {
    }

    [ComImport, Guid("F3181292-AE75-4F74-A570-161C6F4DF6B2"), CoClass(typeof(CMultiMonitorsClass))]
    public interface CMultiMonitors : _CMultiMonitors
    {
    }

    [ComImport, Guid("79CDB431-7BEC-46D7-B3DC-0CC63DE71538"), CoClass(typeof(CNullClass))]
    public interface CNull : _CNull
    {
    }

    /// <summary>
    /// Like CCodeEls, it extends IEnumerable so foreach reaches its GetEnumerator.
    /// </summary>
    [ComImport, Guid("688413E1-74A7-4E8C-8924-7DF5BAC80B75"), CoClass(typeof(COpenDocumentsClass))]
    public interface COpenDocuments : _COpenDocuments, System.Collections.IEnumerable
    {
    }

    [ComImport, Guid("8F17715D-47E0-46E8-AD9C-6C517F44A83C"), CoClass(typeof(COutputPaneClass))]
    public interface COutputPane : _COutputPane
    {
    }

    /// <summary>
    /// Exposes _CSuppGlobal, including the five properties that CSuppGlobal.cs adds to that partial
    /// interface.
    /// </summary>
    [ComImport, Guid("2870C62B-A746-41C6-B247-48ED3AB6E972"), CoClass(typeof(CSuppGlobalClass))]
    public interface CSuppGlobal : _CSuppGlobal
    {
    }

    [ComImport, Guid("FE0B6B15-D1C0-44F3-8A2A-32E5356D435E"), CoClass(typeof(CSysMetricsClass))]
    public interface CSysMetrics : _CSysMetrics
    {
    }

    [ComImport, Guid("601349D4-24B7-48E0-9B6A-5BB145B0E151"), CoClass(typeof(CSystemFontsClass))]
    public interface CSystemFonts : _CSystemFonts
    {
    }

    [ComImport, Guid("D9609002-831A-4C1A-B0F6-480F8BC866E9"), CoClass(typeof(CTempFileClass))]
    public interface CTempFile : _CTempFile
    {
    }

    [ComImport, Guid("0A1187A5-F976-4556-8C34-CDC5612742FE"), CoClass(typeof(CUndoContextClass))]
    public interface CUndoContext : _CUndoContext
    {
    }

    // Mono has no event providers: it calls the component's own implementation of this interface, found by the Guid.
    [ComEventInterface(typeof(__CCodeEngine), typeof(__CCodeEngine_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false), Guid("43DC4E70-8090-4CB2-B022-844062BE8558")]
    public interface __CCodeEngine_Event
    {
        /// <summary>
        /// These are the four events a handler can join through a CCodeEngine reference. The
        /// provider type named in ComEventInterface carries out each add and remove.
        /// </summary>
        event __CCodeEngine_ElementAddedEventHandler ElementAdded;
        event __CCodeEngine_ElementChangedEventHandler ElementChanged;
        event __CCodeEngine_ElementRemovedEventHandler ElementRemoved;
        event __CCodeEngine_DocumentRefreshedEventHandler DocumentRefreshed;
    }

    public partial class CCodeEngineClass
    {
        /// <summary>
        /// A read-write property whose setter value goes in only. Its DispId must equal the one the
        /// engine interface uses for Suspended, or late-bound calls miss it.
        /// </summary>
        [DispId(1745027100)]
        public virtual extern bool Suspended { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] [param: In] set; }

        /// <summary>
        /// The runtime supplies add and remove for these extern events, so handlers attached to a
        /// CCodeEngineClass reach the component's events.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeEngine_ElementAddedEventHandler ElementAdded;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeEngine_ElementChangedEventHandler ElementChanged;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeEngine_ElementRemovedEventHandler ElementRemoved;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeEngine_DocumentRefreshedEventHandler DocumentRefreshed;
    }

    internal sealed partial class __CCodeEngine_EventProvider
    {
        /// <summary>
        /// These explicit implementations send each add or remove made through __CCodeEngine_Event
        /// to the provider's add_ or remove_ method of the same event name.
        /// </summary>
        event __CCodeEngine_ElementAddedEventHandler __CCodeEngine_Event.ElementAdded { add { add_ElementAdded(value); } remove { remove_ElementAdded(value); } }
        event __CCodeEngine_ElementChangedEventHandler __CCodeEngine_Event.ElementChanged { add { add_ElementChanged(value); } remove { remove_ElementChanged(value); } }
        event __CCodeEngine_ElementRemovedEventHandler __CCodeEngine_Event.ElementRemoved { add { add_ElementRemoved(value); } remove { remove_ElementRemoved(value); } }
        event __CCodeEngine_DocumentRefreshedEventHandler __CCodeEngine_Event.DocumentRefreshed { add { add_DocumentRefreshed(value); } remove { remove_DocumentRefreshed(value); } }
    }

    /// <summary>
    /// Ties the __CCodeWndHandler source interface to its provider, so += on a CCodeWndHandler
    /// reaches the component's events.
    /// </summary>
    [ComEventInterface(typeof(__CCodeWndHandler), typeof(__CCodeWndHandler_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __CCodeWndHandler_Event
    {
        /// <summary>
        /// The two events use separate delegate types, so each handler must match the signature of
        /// the event it joins.
        /// </summary>
        event __CCodeWndHandler_CodeWindowMessageExEventHandler CodeWindowMessageEx;
        event __CCodeWndHandler_CodeWindowMessageEventHandler CodeWindowMessage;
    }

    public partial class CCodeWndHandlerClass
    {
        /// <summary>
        /// Works like the engine's extern events: the runtime supplies add and remove for both
        /// message events.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeWndHandler_CodeWindowMessageExEventHandler CodeWindowMessageEx;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeWndHandler_CodeWindowMessageEventHandler CodeWindowMessage;
    }

    internal sealed partial class __CCodeWndHandler_EventProvider
    {
        /// <summary>
        /// Forwards the two interface events to the provider's add_ and remove_ methods, following
        /// the engine provider's pattern.
        /// </summary>
        event __CCodeWndHandler_CodeWindowMessageExEventHandler __CCodeWndHandler_Event.CodeWindowMessageEx { add { add_CodeWindowMessageEx(value); } remove { remove_CodeWindowMessageEx(value); } }
        event __CCodeWndHandler_CodeWindowMessageEventHandler __CCodeWndHandler_Event.CodeWindowMessage { add { add_CodeWindowMessage(value); } remove { remove_CodeWindowMessage(value); } }
    }

    /// <summary>
    /// Default interface of CProjectItemClass, with the one member its callers use (the 2K5 bulk
    /// processor); the files give no IID or CLSID, so the GUIDs are new.
    /// </summary>
    [ComImport, Guid("5E3A1C27-8D4B-4F0E-9B62-71C0A3D5E8F4")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CProjectItem
    {
        /// <summary>
        /// Both the project item and the CAppSettings object go by reference as interface pointers,
        /// and the result comes back as a bool.
        /// </summary>
        [DispId(1610809359)]
        bool IsExceptedProjectItem([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX, [MarshalAs(UnmanagedType.Interface)] ref CAppSettings oApp);
    }

    [ComImport, Guid("5E3A1C27-8D4B-4F0E-9B62-71C0A3D5E8F4"), CoClass(typeof(CProjectItemClass))]
    public interface CProjectItem : _CProjectItem
    {
    }

    /// <summary>
    /// ClassInterfaceType.None means no class interface is generated, so callers reach the object
    /// through _CProjectItem, and new CProjectItem() creates it through the CoClass link.
    /// </summary>
    [ComImport, Guid("A4C62E19-0B7D-4D35-8E1F-96B2D7C3F05A"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CProjectItemClass : _CProjectItem, CProjectItem
    {
        /// <summary>
        /// Uses the same DispId as the interface member it implements; the two must stay equal.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [DispId(1610809359)]
        public virtual extern bool IsExceptedProjectItem([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX, [MarshalAs(UnmanagedType.Interface)] ref CAppSettings oApp);
    }
}
