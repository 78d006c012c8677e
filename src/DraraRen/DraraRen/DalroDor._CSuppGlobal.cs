namespace DraraRen
{
    using EnvDTE;
    using EnvDTE80;
    using stdole;
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

#if DRARAREN_CSUPPGLOBAL_COPY // a repeat of the members that _CSuppGlobal holds in SuppLibrary_TLB.cs and CSuppGlobal.cs
    /// <summary>
    /// Interface for CSuppGlobal Ax COM object
    /// </summary>
    [Guid("E872984A-B912-4269-B97A-DF8C33FC9B8E")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface _CSuppGlobal
    {
        /// <summary>
        /// Members are matched to the COM object by DispId and vtable order, so reordering,
        /// inserting or removing declarations in this interface breaks calls through the dual
        /// interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809353)]
        short CreatePath([In, MarshalAs(UnmanagedType.BStr)] string completeDirectory);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809354)]
        bool AreGraphicsVisible();

        /// <summary>
        /// DisplayMessage is optional and defaults to true, so a caller that omits it opts in to
        /// whatever message the COM side shows.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809355)]
        bool CanModifySingleDocument([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out, Optional, DefaultParameterValue(true)] ref bool DisplayMessage);

        /// <summary>
        /// The Optional and IDispatchConstant marks on tpX let callers omit the point; the omitted
        /// value then reaches the COM side as a dispatch constant, not as a real TextPoint.
        /// MaxDepth falls back to depthFields when left out.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809356)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CodeElement CEFP([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref TextPoint tpX, [In, Out, Optional, DefaultParameterValue(CEFP_MaxDepth.depthFields)] ref CEFP_MaxDepth MaxDepth);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809357)]
        void DebugLog([In, Out, MarshalAs(UnmanagedType.BStr)] ref string EventDescription);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809358)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string DoHL([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Text);

        /// <summary>
        /// Both handles are 32-bit ints passed by ref, so they carry only the low 32 bits of a
        /// handle value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809359)]
        void DrawGrip([In, Out] ref int ClientHwnd, [In, Out] ref int ClientHDC);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809360)]
        int EstimateProjectItems([In, Out, MarshalAs(UnmanagedType.Interface)] ref ProjectItems piXs);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809361)]
        int EstimateSolutionItems([In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE2 DTEObject);

        /// <summary>
        /// All four switches default to true when omitted. ComboBoxObject is marshalled as
        /// IDispatch, so any late-bound combo object can be passed without a typed wrapper.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809362)]
        void FillScopeCombo([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE2 DTEObject, [In, Out, Optional, DefaultParameterValue(true)] ref bool AllOpenDocuments, [In, Out, Optional, DefaultParameterValue(true)] ref bool FilterByActiveProjectLang, [In, Out, Optional, DefaultParameterValue(true)] ref bool CurrentMember, [In, Out, Optional, DefaultParameterValue(true)] ref bool CurrentClass);

        /// <summary>
        /// Reads back from the same IDispatch combo that FillScopeCombo filled, so both calls
        /// should receive the same object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809363)]
        ScopeCombo GetScopeFromCombo([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject);

        /// <summary>
        /// get_hMainWnd and set_hMainWnd share DispId 1745027078, so together they form one
        /// dispatch property; keep the two IDs equal or late-bound callers see two unrelated
        /// members.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027078)]
        int get_hMainWnd();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027078)]
        void set_hMainWnd([In, Out] ref int p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809364)]
        void InitHtmlHelp();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809365)]
        void InitSuppLibrary([In, Out, MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettings_HKCU);

        /// <summary>
        /// This is the only Insure method that takes its arguments by value; the file variant
        /// passes both by ref, so changes made by the COM side are seen only there.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809366)]
        bool InsureDocumentIsModifiable([In, MarshalAs(UnmanagedType.Interface)] DTE2 DTEObject, [In, MarshalAs(UnmanagedType.Interface)] Document docX);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809367)]
        bool InsureFileIsModifiable([In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE2 DTEObject, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809368)]
        bool IsGrayColor();

        /// <summary>
        /// vpX is optional; leaving it out sends a dispatch constant instead of a VirtualPoint. The
        /// same holds for the other IsIn methods below.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809369)]
        bool IsInClass([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VirtualPoint vpX);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809370)]
        bool IsInInterface([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VirtualPoint vpX);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809371)]
        bool IsInMethod([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VirtualPoint vpX);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809372)]
        bool IsInNamespace([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VirtualPoint vpX);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809373)]
        bool IsInType([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VirtualPoint vpX);

        /// <summary>
        /// Only sErrDesc is required. sLocation defaults to "", iLine to 0 and bNoMsgBox to true,
        /// so a call with the description alone shows no message box.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809374)]
        void ProcessError([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sErrDesc, [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string sLocation, [In, Out, Optional, DefaultParameterValue(0)] ref int iLine, [In, Out, Optional, DefaultParameterValue(true)] ref bool bNoMsgBox);

        /// <summary>
        /// hWindow is a 32-bit int, matching the int used for hMainWnd.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809375)]
        void SetWindowOntop([In, Out] ref int hWindow);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809376)]
        void ShutdownHtmlHelp();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027075)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_FileVersion();

        /// <summary>
        /// Shares DispId 1745027075 with get_FileVersion, pairing them as one property; the setter
        /// takes its value by ref as declared in the type library.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027075)]
        void set_FileVersion([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027074)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_VSVersion();

        /// <summary>
        /// Shares DispId 1745027074 with get_VSVersion, so both accessors resolve to the same
        /// dispatch property.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027074)]
        void set_VSVersion([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027073)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_VSEdition();

        /// <summary>
        /// Shares DispId 1745027073 with get_VSEdition, so both accessors resolve to the same
        /// dispatch property.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1745027073)]
        void set_VSEdition([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);

        /// <summary>
        /// IsEnclosing_Out is passed by ref with no default, so every caller must supply a
        /// variable; the COM side can write a result back into it. tpX and MaxDepth follow the same
        /// optional rules as CEFP.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809382)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CodeElement CEFP_FirstBelow([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out] ref bool IsEnclosing_Out, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref TextPoint tpX, [In, Out, Optional, DefaultParameterValue(CEFP_MaxDepth.depthFields)] ref CEFP_MaxDepth MaxDepth);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809383)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetStatusName([In, Out, MarshalAs(UnmanagedType.Interface)] ref ProjectItem piX);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809384)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetGridVisibleColumns([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object oGrid);

        /// <summary>
        /// HookedKeyCode is a 16-bit short passed by ref, and the result is also a short.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809385)]
        short GetStdAsciiCode([In, Out] ref short HookedKeyCode);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809386)]
        void ShowWarningT([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DetailText, [In, Out] ref short T);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809387)]
        void ShowWarning([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DetailText);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809393)]
        bool IsPosInString([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Line, [In, Out] ref int pos);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809394)]
        bool IsEPInString([In, Out, MarshalAs(UnmanagedType.Interface)] ref EditPoint epX);

        /// <summary>
        /// The count comes back as a short, so it is limited to the 16-bit signed range.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809395)]
        short StrCount([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Line, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string substring);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809396)]
        bool IsEPInComment([In, Out, MarshalAs(UnmanagedType.Interface)] ref EditPoint epX, [In, MarshalAs(UnmanagedType.BStr)] string Language);

        /// <summary>
        /// Unlike IsPosInString, this takes Line and pos by value, so the caller's variables cannot
        /// be changed by the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809397)]
        bool IsPosInInlineComment([In, MarshalAs(UnmanagedType.BStr)] string Line, [In] int pos, [In, MarshalAs(UnmanagedType.BStr)] string CommentPrefix);

        /// <summary>
        /// epX is passed by value here, while IsEPInString and IsEPInComment take their EditPoint
        /// by ref.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809398)]
        bool IsEPInBlockComment([In, MarshalAs(UnmanagedType.Interface)] EditPoint epX);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809404)]
        bool IsVS11([In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809410)]
        void UpdateGridVisuals([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grid);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809416)]
        void UpdateXtremeCommandbarVisuals([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object xcbr);

        /// <summary>
        /// exceptions is a single BStr, so any list of items passed through it must be packed into
        /// one string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809422)]
        void UpdateFormVisuals([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object f, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string exceptions);
    }
#endif

    /// <summary>
    /// Interface for cSysMetrics Ax COM object
    /// </summary>
    [Guid("5E4E43C0-4530-47C8-BC9F-993B38208A82")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface _CSysMetrics
    {
        /// <summary>
        /// nIndex is passed by ref, so the caller needs a variable of ESysMetric, not a literal.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809344)]
        int GetMetric([In, Out] ref ESysMetric nIndex);
    }

    /// <summary>
    /// Interface for CSystemFonts Ax COM object
    /// </summary>
    [Guid("03DA69DE-54F7-4ED6-B1E8-0623C8228753")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface _CSystemFonts
    {
        /// <summary>
        /// The font comes back as a stdole StdFont interface; WhatFont is the only by-value input.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809344)]
        [return: MarshalAs(UnmanagedType.Interface)]
        StdFont GetDefaultFont([In] FontType WhatFont);
    }

    /// <summary>
    /// Interface for cTempFile Ax COM object
    /// </summary>
    [Guid("EAF3CC53-E47A-42F9-98C6-46ED1B34D216")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface _CTempFile
    {
        /// <summary>
        /// Prefix defaults to "???" and Path defaults to "" when omitted. Init is declared before
        /// GetTempFile and GetTempPath, which read the settings it takes.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        void Init([In, Out, Optional, DefaultParameterValue("???"), MarshalAs(UnmanagedType.BStr)] ref string Prefix, [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string Path);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetTempFile();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetTempPath();
    }
}
