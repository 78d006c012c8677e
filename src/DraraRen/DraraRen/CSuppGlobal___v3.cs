/*
 * Declares a COM interface through which managed code calls into an unmanaged support object. It
 * exposes flag and string properties, folder and version accessors, and helpers that take Visual
 * Studio automation objects or late-bound controls passed as IDispatch. The automation objects
 * include documents, edit and text points, project items and the DTE. Every member is
 * InternalCall, so the runtime forwards each call to the COM object and no managed body runs.
 * Strings cross as BSTRs, and most arguments are [In, Out] by reference, so the callee may write
 * back into the caller's variables.
 */
namespace DraraRen
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    using AxVisualLogger;
    using EnvDTE;
    using EnvDTE80;
    using DAO;
    using stdole;

    /// <summary>
    /// ComImport with this GUID makes a cast to this interface query the COM object for exactly
    /// this interface identifier, so the GUID must equal the one the unmanaged side implements or
    /// the cast throws InvalidCastException. With no InterfaceType attribute the interface is
    /// treated as dual, and calls go through vtable slots in declaration order. Inserting, removing
    /// or reordering members shifts every later slot, and that includes each get and set accessor.
    /// FHidden only hides the interface in type library browsers.
    /// </summary>
    [ComImport]
    [Guid("317D4920-E564-4065-99A9-4FCB7A1B4776")]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface CSuppGlobal___v3
    {
        /// <summary>
        /// Ids with the 0x4003 prefix are shared by fStayStill, fIsInMessage and the three sTemp
        /// properties. Each get and set pair carries one DispId, and late-bound callers resolve the
        /// member by that number.
        /// </summary>
        [DispId(0x40030000)]
        bool fStayStill
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x40030000)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x40030000)]
            [param: In]
            set;
        }
        [DispId(0x40030001)]
        bool fIsInMessage
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x40030001)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x40030001)]
            [param: In]
            set;
        }
        /// <summary>
        /// BStr marshaling converts between the managed string and a COM BSTR. Because the setter
        /// is marked [In], the value only travels to the object and nothing is copied back.
        /// </summary>
        [DispId(0x40030003)]
        string sTempFindDb
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x40030003)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x40030003)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        [DispId(0x40030004)]
        string sTempSpellDb
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x40030004)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x40030004)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        [DispId(0x40030005)]
        string sTempCodeADb
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x40030005)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x40030005)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030009)]
        short CreatePath([In, MarshalAs(UnmanagedType.BStr)] string completeDirectory);
        /// <summary>
        /// Only a getter is declared, so assigning this property does not compile. The 0x6803
        /// prefix marks property accessors, and this property and MyCsDocsFolder use 0x68030008 and
        /// 0x68030007.
        /// </summary>
        [DispId(0x68030008)]
        string AppDataFolder
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030008)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }
        [DispId(0x68030007)]
        string MyCsDocsFolder
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030007)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000a)]
        bool AreGraphicsVisible();
        /// <summary>
        /// docX and DisplayMessage are both [In, Out] by reference, so the callee may replace
        /// either caller variable. DisplayMessage takes true when the argument is omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000b)]
        bool CanModifySingleDocument([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out, Optional, DefaultParameterValue(true)] ref bool DisplayMessage);
        /// <summary>
        /// tpX is optional, and its omitted default is supplied as an IDispatch constant. MaxDepth
        /// defaults to CEFP_MaxDepth.depthFields. The CodeElement result comes back as a COM
        /// interface pointer.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000c)]
        CodeElement CEFP([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref TextPoint tpX, [In, Out, Optional, DefaultParameterValue(CEFP_MaxDepth.depthFields)] ref CEFP_MaxDepth MaxDepth);
        /// <summary>
        /// EventDescription is [In, Out] by reference, so a BSTR the callee writes back replaces
        /// the caller's string after the call.
        /// </summary>
        [DispId(0x6003000d)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void DebugLog([In, Out, MarshalAs(UnmanagedType.BStr)] ref string EventDescription);
        [DispId(0x6003000e)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string DoHL([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Text);
        /// <summary>
        /// Both handles travel as 32-bit ints by reference.
        /// </summary>
        [DispId(0x6003000f)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void DrawGrip([In, Out] ref int ClientHwnd, [In, Out] ref int ClientHDC);
        [DispId(0x60030010)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int EstimateProjectItems([In, Out, MarshalAs(UnmanagedType.Interface)] ref ProjectItems piXs);
        [DispId(0x60030011)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int EstimateSolutionItems([In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE2 DTEObject);
        /// <summary>
        /// ComboBoxObject is passed as IDispatch, so any late-bound control object is accepted at
        /// compile time. The four trailing flags each default to true when omitted.
        /// </summary>
        [DispId(0x60030012)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void FillScopeCombo([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE2 DTEObject, [In, Out, Optional, DefaultParameterValue(true)] ref bool AllOpenDocuments, [In, Out, Optional, DefaultParameterValue(true)] ref bool FilterByActiveProjectLang, [In, Out, Optional, DefaultParameterValue(true)] ref bool CurrentMember, [In, Out, Optional, DefaultParameterValue(true)] ref bool CurrentClass);
        /// <summary>
        /// Takes the combo as a late-bound IDispatch object, in the same way FillScopeCombo does,
        /// and returns a ScopeCombo value.
        /// </summary>
        [DispId(0x60030013)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        ScopeCombo GetScopeFromCombo([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject);
        /// <summary>
        /// hMainWnd is exposed as SpecialName get_ and set_ methods rather than a C# property
        /// because its setter takes the value by reference. Both methods share DispId 0x68030006
        /// and occupy two consecutive vtable slots.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(0x68030006)]
        int get_hMainWnd();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(0x68030006)]
        void set_hMainWnd([In, Out] ref int value);
        [DispId(0x68030005)]
        CHtmlHelp htmlhelp
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(0x68030005)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }
        [DispId(0x60030014)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void InitHtmlHelp();
        [DispId(0x60030015)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void InitSuppLibrary([In, Out, MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettings_HKCU);
        /// <summary>
        /// Unlike most members, both arguments here are [In] by value, so the callee cannot replace
        /// the caller's references. InsureFileIsModifiable below takes its arguments by reference
        /// instead.
        /// </summary>
        [DispId(0x60030016)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool InsureDocumentIsModifiable([In, MarshalAs(UnmanagedType.Interface)] DTE2 DTEObject, [In, MarshalAs(UnmanagedType.Interface)] Document docX);
        [DispId(0x60030017)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool InsureFileIsModifiable([In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE2 DTEObject, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030018)]
        bool IsGrayColor();
        /// <summary>
        /// IsInClass, IsInInterface, IsInMethod, IsInNamespace and IsInType share one shape. Each
        /// takes a document by reference and an optional VirtualPoint whose omitted default is an
        /// IDispatch constant.
        /// </summary>
        [DispId(0x60030019)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsInClass([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VirtualPoint vpX);
        [DispId(0x6003001a)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsInInterface([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VirtualPoint vpX);
        [DispId(0x6003001b)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsInMethod([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VirtualPoint vpX);
        [DispId(0x6003001c)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsInNamespace([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VirtualPoint vpX);
        [DispId(0x6003001d)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsInType([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VirtualPoint vpX);
        /// <summary>
        /// Only sErrDesc is required. When omitted, sLocation defaults to an empty string, iLine to
        /// 0 and bNoMsgBox to true.
        /// </summary>
        [DispId(0x6003001e)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ProcessError([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sErrDesc, [In, Out, Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string sLocation, [In, Out, Optional, DefaultParameterValue(0)] ref int iLine, [In, Out, Optional, DefaultParameterValue(true)] ref bool bNoMsgBox);
        [DispId(0x6003001f)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetWindowOntop([In, Out] ref int hWindow);
        [DispId(0x60030020)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShutdownHtmlHelp();
        /// <summary>
        /// DispId 1745027076 is 0x68030004 written in decimal, in the same accessor range as the
        /// hex ids above. FileVersion, VSVersion, VSEdition and STANDARD_SCC_MESSAGE continue
        /// downward to 1745027072, which is 0x68030000.
        /// </summary>
        [DispId(1745027076)]
        AxVisualLogger.VisualLogger VLogger {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027076)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }
        /// <summary>
        /// FileVersion, VSVersion and VSEdition follow the hMainWnd pattern. Each is a pair of
        /// SpecialName accessor methods whose setter takes the BSTR by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027075)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_FileVersion();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027075)]
        void set_FileVersion([In, Out, MarshalAs(UnmanagedType.BStr)] ref string value);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027074)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_VSVersion();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027074)]
        void set_VSVersion([In, Out, MarshalAs(UnmanagedType.BStr)] ref string value);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027073)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_VSEdition();
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(1745027073)]
        void set_VSEdition([In, Out, MarshalAs(UnmanagedType.BStr)] ref string value);
        /// <summary>
        /// IsEnclosing_Out is a required bool passed by reference that the callee can write. It
        /// comes before the optional tpX and MaxDepth, which take the same defaults as in CEFP.
        /// </summary>
        [DispId(0x60030026)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CodeElement CEFP_FirstBelow([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out] ref bool IsEnclosing_Out, [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref TextPoint tpX, [In, Out, Optional, DefaultParameterValue(CEFP_MaxDepth.depthFields)] ref CEFP_MaxDepth MaxDepth);
        [DispId(1745027072)]
        string STANDARD_SCC_MESSAGE
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1745027072)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030027)]
        string GetStatusName([In, Out, MarshalAs(UnmanagedType.Interface)] ref ProjectItem piX);
        [DispId(0x60030028)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        string GetGridVisibleColumns([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object oGrid);
        [DispId(0x60030029)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        short GetStdAsciiCode([In, Out] ref short HookedKeyCode);
        [DispId(0x6003002a)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShowWarningT([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DetailText, [In, Out] ref short T);
        [DispId(0x6003002b)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShowWarning([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DetailText);
        /// <summary>
        /// pos is an int position within Line. Both arguments are [In, Out] by reference here,
        /// whereas IsPosInInlineComment takes its arguments by value.
        /// </summary>
        [DispId(0x60030031)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsPosInString([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Line, [In, Out] ref int pos);
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030032)]
        bool IsEPInString([In, Out, MarshalAs(UnmanagedType.Interface)] ref EditPoint epX);
        [DispId(0x60030033)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        short StrCount([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Line, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string substring);
        /// <summary>
        /// epX is passed by reference, but Language is [In] by value, so only the edit point can be
        /// written back.
        /// </summary>
        [DispId(0x60030034)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsEPInComment([In, Out, MarshalAs(UnmanagedType.Interface)] ref EditPoint epX, [In, MarshalAs(UnmanagedType.BStr)] string Language);
        [DispId(0x60030035)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsPosInInlineComment([In, MarshalAs(UnmanagedType.BStr)] string Line, [In] int pos, [In, MarshalAs(UnmanagedType.BStr)] string CommentPrefix);
        /// <summary>
        /// epX is [In] by value here, so this method cannot replace the caller's EditPoint, unlike
        /// IsEPInString and IsEPInComment.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030036)]
        bool IsEPInBlockComment([In, MarshalAs(UnmanagedType.Interface)] EditPoint epX);
        /// <summary>
        /// This method takes the EnvDTE DTE interface rather than DTE2, which most other members
        /// use.
        /// </summary>
        [DispId(0x6003003c)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool IsVS11([In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject);
        /// <summary>
        /// grid, xcbr and f are late-bound objects passed as IDispatch by reference.
        /// UpdateFormVisuals also takes its exceptions string by reference.
        /// </summary>
        [DispId(0x60030042)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void UpdateGridVisuals([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grid);
        [DispId(0x60030048)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void UpdateXtremeCommandbarVisuals([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object xcbr);
        [DispId(0x6003004e)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void UpdateFormVisuals([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object f, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string exceptions);
    }
}
