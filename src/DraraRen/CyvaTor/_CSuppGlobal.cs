/*
 * Declares the dual COM interface through which managed code calls the add-in's shared helper
 * routines held in an unmanaged library. Strings cross as BSTRs, and most arguments are passed by
 * reference, so the callee can overwrite the caller's variable. Because the interface is imported
 * and dual, the order of its members fixes the vtable slots, so reordering, inserting or removing
 * members breaks calls unless the type library changes to match. Each property appears as a
 * get_/set_ method pair that shares one DispId.
 */
namespace CyvaTor
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// global helper routines shared by the add-in: paths, documents, code elements, combos, warnings and version details
    /// </summary>
    [ComImport]
    [Guid("2870C62B-A746-41C6-B247-48ED3AB6E972")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public partial interface _CSuppGlobal
    {
        [DispId(1610809350)]
        short CreatePath([In] [MarshalAs(UnmanagedType.BStr)] string completeDirectory);

        [DispId(1610809351)]
        bool AreGraphicsVisible();

        /// <summary>
        /// DisplayMessage defaults to true when omitted, and because it is passed in and out, the
        /// callee may change the caller's variable.
        /// </summary>
        [DispId(1610809352)]
        bool CanModifySingleDocument([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In] [Out] [Optional] [DefaultParameterValue(true)] ref bool DisplayMessage);

        /// <summary>
        /// tpX may be omitted. MaxDepth defaults to CEFP_MaxDepth.depthFields and is passed by
        /// reference, so its value after the call is whatever the callee left.
        /// </summary>
        [DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.CodeElement CEFP([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [Optional] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] ref EnvDTE.TextPoint tpX, [In] [Out] [Optional] [DefaultParameterValue(CEFP_MaxDepth.depthFields)] ref CEFP_MaxDepth MaxDepth);

        /// <summary>
        /// EventDescription is an in-out BSTR, so the callee may replace the caller's string.
        /// </summary>
        [DispId(1610809354)]
        void DebugLog([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string EventDescription);

        [DispId(1610809355)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string DoHL([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string Text);

        [DispId(1610809356)]
        void DrawGrip([In] [Out] ref int ClientHwnd, [In] [Out] ref int ClientHDC);

        [DispId(1610809357)]
        int EstimateProjectItems([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItems piXs);

        [DispId(1610809358)]
        int EstimateSolutionItems([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject);

        /// <summary>
        /// The combo arrives as a late-bound IDispatch object rather than a typed control.
        /// AllOpenDocuments, FilterByActiveProjectLang and CurrentMember default to true and
        /// CurrentClass to false when omitted.
        /// </summary>
        [DispId(1610809359)]
        void FillScopeCombo([In] [Out] [MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject, [In] [Out] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [In] [Out] [Optional] [DefaultParameterValue(true)] ref bool AllOpenDocuments, [In] [Out] [Optional] [DefaultParameterValue(true)] ref bool FilterByActiveProjectLang, [In] [Out] [Optional] [DefaultParameterValue(true)] ref bool CurrentMember, [In] [Out] [Optional] [DefaultParameterValue(false)] ref bool CurrentClass);

        /// <summary>
        /// Takes the combo in the same late-bound form as FillScopeCombo and returns the ScopeCombo
        /// value directly rather than through a reference.
        /// </summary>
        [DispId(1610809360)]
        ScopeCombo GetScopeFromCombo([In] [Out] [MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject);

        /// <summary>
        /// get_hMainWnd and set_hMainWnd share one DispId and together form the hMainWnd property,
        /// with the window handle carried as a 32-bit int.
        /// </summary>
        [DispId(1745027075)]
        int get_hMainWnd();

        [DispId(1745027075)]
        void set_hMainWnd([In] [Out] ref int p0);

        [DispId(1610809361)]
        void InitHtmlHelp();

        [DispId(1610809362)]
        void InitSuppLibrary([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettings_HKCU);

        /// <summary>
        /// Unlike the other Insure method, both arguments here are in-only and passed by value, so
        /// the caller's references cannot be replaced.
        /// </summary>
        [DispId(1610809363)]
        bool InsureDocumentIsModifiable([In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.DTE DTEObject, [In] [MarshalAs(UnmanagedType.Interface)] EnvDTE.Document docX);

        /// <summary>
        /// DTEObject and FileName are both in-out, so the callee may hand back different values.
        /// </summary>
        [DispId(1610809364)]
        bool InsureFileIsModifiable([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string FileName);

        [DispId(1610809365)]
        bool IsGrayColor();

        /// <summary>
        /// IsInClass and the four IsIn methods after it share one shape: a document, plus an
        /// optional VirtualPoint that may be left out.
        /// </summary>
        [DispId(1610809366)]
        bool IsInClass([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In] [Out] [Optional] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] ref EnvDTE.VirtualPoint vpX);

        [DispId(1610809367)]
        bool IsInInterface([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In] [Out] [Optional] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] ref EnvDTE.VirtualPoint vpX);

        [DispId(1610809368)]
        bool IsInMethod([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In] [Out] [Optional] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] ref EnvDTE.VirtualPoint vpX);

        [DispId(1610809369)]
        bool IsInNamespace([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In] [Out] [Optional] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] ref EnvDTE.VirtualPoint vpX);

        [DispId(1610809370)]
        bool IsInType([In] [Out] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In] [Out] [Optional] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] ref EnvDTE.VirtualPoint vpX);

        /// <summary>
        /// sErrDesc is passed by reference but marked in-only. When omitted, sLocation defaults to
        /// an empty string, iLine to 0 and bNoMsgBox to false.
        /// </summary>
        [DispId(1610809371)]
        void ProcessError([In] [MarshalAs(UnmanagedType.BStr)] ref string sErrDesc, [In] [Optional] [DefaultParameterValue("")] [MarshalAs(UnmanagedType.BStr)] ref string sLocation, [In] [Out] [Optional] [DefaultParameterValue(0)] ref int iLine, [In] [Out] [Optional] [DefaultParameterValue(false)] ref bool bNoMsgBox);

        [DispId(1610809372)]
        void SetWindowOntop([In] [Out] ref int hWindow);

        [DispId(1610809373)]
        void ShutdownHtmlHelp();

        /// <summary>
        /// IsEnclosing_Out is required and returns a second result through the reference alongside
        /// the element. tpX and MaxDepth follow the same rules as in CEFP.
        /// </summary>
        [DispId(1610809379)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.CodeElement CEFP_FirstBelow([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In] [Out] ref bool IsEnclosing_Out, [Optional] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant] ref EnvDTE.TextPoint tpX, [In] [Out] [Optional] [DefaultParameterValue(CEFP_MaxDepth.depthFields)] ref CEFP_MaxDepth MaxDepth);

        [DispId(1610809380)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetStatusName([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);

        [DispId(1610809381)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetGridVisibleColumns([In] [Out] [MarshalAs(UnmanagedType.IDispatch)] ref object oGrid);

        /// <summary>
        /// HookedKeyCode travels by reference as a 16-bit value, and the result is also a short.
        /// </summary>
        [DispId(1610809382)]
        short GetStdAsciiCode([In] [Out] ref short HookedKeyCode);

        [DispId(1610809383)]
        void ShowWarningT([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string DetailText, [In] [Out] ref short T);

        /// <summary>
        /// DetailText defaults to an empty string when omitted. ShowWarningT takes the same text
        /// plus a short T.
        /// </summary>
        [DispId(1610809384)]
        void ShowWarning([Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string DetailText);

        /// <summary>
        /// FileVersion, VSVersion and VSEdition are each a BSTR property exposed as get_/set_
        /// pairs. Each setter takes its value by reference.
        /// </summary>
        [DispId(1745027115)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_FileVersion();

        [DispId(1745027115)]
        void set_FileVersion([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string p0);

        [DispId(1745027114)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_VSVersion();

        [DispId(1745027114)]
        void set_VSVersion([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string p0);

        [DispId(1745027113)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_VSEdition();

        [DispId(1745027113)]
        void set_VSEdition([In] [Out] [MarshalAs(UnmanagedType.BStr)] ref string p0);
    }
}
