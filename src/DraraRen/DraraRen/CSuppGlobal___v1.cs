/*
 * Declares the managed view of a hidden COM interface, identified by its GUID, that gives access
 * to a shared support object: flags, database paths, folder and version strings, position tests on
 * EnvDTE documents, scope-combo helpers, warnings, logging and visual updates of hosted controls.
 * Every member is an InternalCall stub, so the runtime forwards each call to the COM object and no
 * managed logic runs here. With no InterfaceType attribute the interface is dual, so declaration
 * order fixes the vtable slots. Reordering, inserting or removing members breaks calls, and each
 * DispId must match the server.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using AxVisualLogger;
using EnvDTE;
using EnvDTE80;

namespace DraraRen {
    /// <summary>
    /// CSuppGlobal___v1  COM Interface
    /// </summary>
    [ComImport]
    [Guid( "05500015-6413-4306-8BBF-5FB5B860AA18" )]
    [TypeLibType( TypeLibTypeFlags.FHidden )]
    public interface CSuppGlobal___v1 {
        /// <summary>
        /// Getter and setter share one DispId, which is how IDispatch pairs the two accessors of a
        /// property. The setter's value is marked In, so it travels only to the server.
        /// </summary>
        [DispId( 1073938432 )]
        bool fStayStill {
            [MethodImpl( MethodImplOptions.InternalCall )]
            [DispId( 1073938432 )]
            get;
            [MethodImpl( MethodImplOptions.InternalCall )]
            [DispId( 1073938432 )]
            [param: In]
            set;
        }

        /// <summary>
        /// This flag is held by the COM object, not by this process, so every read and write is a
        /// cross-boundary call. That object is the state shared between callers.
        /// </summary>
        [DispId( 1073938433 )]
        bool fIsInMessage {
            [MethodImpl( MethodImplOptions.InternalCall )]
            [DispId( 1073938433 )]
            get;
            [MethodImpl( MethodImplOptions.InternalCall )]
            [DispId( 1073938433 )]
            [param: In]
            set;
        }

        /// <summary>
        /// String properties marshal as BSTR both ways, so the runtime converts between .NET
        /// strings and COM strings on each get and set.
        /// </summary>
        [DispId( 1073938435 )]
        string sTempFindDb {
            [MethodImpl( MethodImplOptions.InternalCall )]
            [DispId( 1073938435 )]
            [return: MarshalAs( UnmanagedType.BStr )]
            get;
            [MethodImpl( MethodImplOptions.InternalCall )]
            [DispId( 1073938435 )]
            [param: In]
            [param: MarshalAs( UnmanagedType.BStr )]
            set;
        }

        [DispId( 1073938436 )]
        string sTempSpellDb {
            [MethodImpl( MethodImplOptions.InternalCall )]
            [DispId( 1073938436 )]
            [return: MarshalAs( UnmanagedType.BStr )]
            get;
            [MethodImpl( MethodImplOptions.InternalCall )]
            [DispId( 1073938436 )]
            [param: In]
            [param: MarshalAs( UnmanagedType.BStr )]
            set;
        }

        [DispId( 1073938437 )]
        string sTempCodeADb {
            [MethodImpl( MethodImplOptions.InternalCall )]
            [DispId( 1073938437 )]
            [return: MarshalAs( UnmanagedType.BStr )]
            get;
            [MethodImpl( MethodImplOptions.InternalCall )]
            [DispId( 1073938437 )]
            [param: In]
            [param: MarshalAs( UnmanagedType.BStr )]
            set;
        }

        /// <summary>
        /// The directory string is passed In by value, not by ref, so the server cannot write a
        /// changed path back to the caller. The meaning of the short result is defined by the
        /// server.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809353 )]
        short CreatePath( [In][MarshalAs( UnmanagedType.BStr )] string completeDirectory );

        /// <summary>
        /// This property is read-only, so only the getter exists. A setter cannot be added without
        /// a matching server member and slot.
        /// </summary>
        [DispId( 1745027080 )]
        string AppDataFolder {
            [MethodImpl( MethodImplOptions.InternalCall )]
            [DispId( 1745027080 )]
            [return: MarshalAs( UnmanagedType.BStr )]
            get;
        }

        [DispId( 1745027079 )]
        string MyCsDocsFolder {
            [MethodImpl( MethodImplOptions.InternalCall )]
            [DispId( 1745027079 )]
            [return: MarshalAs( UnmanagedType.BStr )]
            get;
        }

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809354 )]
        bool AreGraphicsVisible();

        /// <summary>
        /// Both arguments are in/out refs, so the server may replace docX or DisplayMessage in the
        /// caller's variables. DisplayMessage is optional with a default of true. C# lets callers
        /// of ComImport interfaces omit ref. In that case a temporary is passed and any write-back
        /// is lost.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809355 )]
        bool CanModifySingleDocument( [In][Out][MarshalAs( UnmanagedType.Interface )] ref Document docX,
            [In][Out][Optional][DefaultParameterValue( true )] ref bool DisplayMessage );

        /// <summary>
        /// If tpX is omitted, IDispatchConstant makes its default a null dispatch pointer. If
        /// MaxDepth is omitted, it defaults to depthFields. The returned CodeElement is marshaled
        /// as an interface pointer.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809356 )]
        [return: MarshalAs( UnmanagedType.Interface )]
        CodeElement CEFP( [In][Out][MarshalAs( UnmanagedType.Interface )] ref Document docX,
            [In][Out][Optional][MarshalAs( UnmanagedType.Interface )][IDispatchConstant] ref TextPoint tpX,
            [In][Out][Optional][DefaultParameterValue( CEFP_MaxDepth.depthFields )] ref CEFP_MaxDepth MaxDepth );

        /// <summary>
        /// The description is passed by ref, so a caller who needs the text unchanged afterwards
        /// should pass a copy.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809357 )]
        void DebugLog( [In][Out][MarshalAs( UnmanagedType.BStr )] ref string EventDescription );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809358 )]
        [return: MarshalAs( UnmanagedType.BStr )]
        string DoHL( [In][Out][MarshalAs( UnmanagedType.BStr )] ref string Text );

        /// <summary>
        /// Window and device-context handles are plain 32-bit ints here. On a 64-bit process, wider
        /// handle values would not fit.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809359 )]
        void DrawGrip( [In][Out] ref int ClientHwnd, [In][Out] ref int ClientHDC );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809360 )]
        int EstimateProjectItems( [In][Out][MarshalAs( UnmanagedType.Interface )] ref ProjectItems piXs );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809361 )]
        int EstimateSolutionItems( [In][Out][MarshalAs( UnmanagedType.Interface )] ref DTE2 DTEObject );

        /// <summary>
        /// The combo box crosses as a late-bound IDispatch object rather than a typed interface.
        /// The four optional flags each default to true when omitted.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809362 )]
        void FillScopeCombo( [In][Out][MarshalAs( UnmanagedType.IDispatch )] ref object ComboBoxObject,
            [In][Out][MarshalAs( UnmanagedType.Interface )] ref DTE2 DTEObject,
            [In][Out][Optional][DefaultParameterValue( true )] ref bool AllOpenDocuments,
            [In][Out][Optional][DefaultParameterValue( true )] ref bool FilterByActiveProjectLang,
            [In][Out][Optional][DefaultParameterValue( true )] ref bool CurrentMember,
            [In][Out][Optional][DefaultParameterValue( true )] ref bool CurrentClass );

        /// <summary>
        /// This reads back from the same IDispatch combo that FillScopeCombo populated, so the two
        /// calls are meant to work on one control.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809363 )]
        ScopeCombo GetScopeFromCombo( [In][Out][MarshalAs( UnmanagedType.IDispatch )] ref object ComboBoxObject );

        /// <summary>
        /// hMainWnd is exposed as explicit accessor methods sharing one DispId, because its setter
        /// takes the value by ref. This cannot be declared as an ordinary C# property setter.
        /// Callers invoke get_hMainWnd and set_hMainWnd directly.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [SpecialName]
        [DispId( 1745027078 )]
        int get_hMainWnd();

        [MethodImpl( MethodImplOptions.InternalCall )]
        [SpecialName]
        [DispId( 1745027078 )]
        void set_hMainWnd( [In][Out] ref int p0 );

        /// <summary>
        /// The HTML-help object returned here sits alongside InitHtmlHelp and ShutdownHtmlHelp. Its
        /// lifetime is managed by the server through those calls.
        /// </summary>
        [DispId( 1745027077 )]
        CHtmlHelp htmlhelp {
            [MethodImpl( MethodImplOptions.InternalCall )]
            [DispId( 1745027077 )]
            [return: MarshalAs( UnmanagedType.Interface )]
            get;
        }

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809364 )]
        void InitHtmlHelp();

        /// <summary>
        /// Takes the settings object by ref as an interface pointer, so the server may hand back a
        /// different instance in the caller's variable.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809365 )]
        void InitSuppLibrary( [In][Out][MarshalAs( UnmanagedType.Interface )] ref CAppSettings AppSettings_HKCU );

        /// <summary>
        /// Unlike most members, both arguments here are In-only values, so neither the DTE object
        /// nor the document can be replaced by the call.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809366 )]
        bool InsureDocumentIsModifiable( [In][MarshalAs( UnmanagedType.Interface )] DTE2 DTEObject, [In][MarshalAs( UnmanagedType.Interface )] Document docX );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809367 )]
        bool InsureFileIsModifiable( [In][Out][MarshalAs( UnmanagedType.Interface )] ref DTE2 DTEObject,
            [In][Out][MarshalAs( UnmanagedType.BStr )] ref string FileName );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809368 )]
        bool IsGrayColor();

        /// <summary>
        /// IsInClass, IsInInterface, IsInMethod, IsInNamespace and IsInType share one shape: a
        /// document plus an optional VirtualPoint. An omitted point defaults to a null dispatch
        /// pointer.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809369 )]
        bool IsInClass( [In][Out][MarshalAs( UnmanagedType.Interface )] ref Document docX,
            [In][Out][Optional][MarshalAs( UnmanagedType.Interface )][IDispatchConstant] ref VirtualPoint vpX );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809370 )]
        bool IsInInterface( [In][Out][MarshalAs( UnmanagedType.Interface )] ref Document docX,
            [In][Out][Optional][MarshalAs( UnmanagedType.Interface )][IDispatchConstant] ref VirtualPoint vpX );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809371 )]
        bool IsInMethod( [In][Out][MarshalAs( UnmanagedType.Interface )] ref Document docX,
            [In][Out][Optional][MarshalAs( UnmanagedType.Interface )][IDispatchConstant] ref VirtualPoint vpX );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809372 )]
        bool IsInNamespace( [In][Out][MarshalAs( UnmanagedType.Interface )] ref Document docX,
            [In][Out][Optional][MarshalAs( UnmanagedType.Interface )][IDispatchConstant] ref VirtualPoint vpX );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809373 )]
        bool IsInType( [In][Out][MarshalAs( UnmanagedType.Interface )] ref Document docX,
            [In][Out][Optional][MarshalAs( UnmanagedType.Interface )][IDispatchConstant] ref VirtualPoint vpX );

        /// <summary>
        /// Only sErrDesc is required. An omitted sLocation becomes an empty string, an omitted
        /// iLine becomes 0, and an omitted bNoMsgBox becomes true.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809374 )]
        void ProcessError( [In][Out][MarshalAs( UnmanagedType.BStr )] ref string sErrDesc,
            [In][Out][Optional][MarshalAs( UnmanagedType.BStr )][DefaultParameterValue( "" )] ref string sLocation,
            [In][Out][Optional][DefaultParameterValue( 0 )] ref int iLine, [In][Out][Optional][DefaultParameterValue( true )] ref bool bNoMsgBox );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809375 )]
        void SetWindowOntop( [In][Out] ref int hWindow );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809376 )]
        void ShutdownHtmlHelp();

        /// <summary>
        /// Returns the logger from the AxVisualLogger library as a COM interface pointer held by
        /// the server.
        /// </summary>
        [DispId( 1745027076 )]
        VisualLogger VLogger {
            [MethodImpl( MethodImplOptions.InternalCall )]
            [DispId( 1745027076 )]
            [return: MarshalAs( UnmanagedType.Interface )]
            get;
        }

        /// <summary>
        /// FileVersion, VSVersion and VSEdition each follow the same pattern as hMainWnd: explicit
        /// get_/set_ methods sharing a DispId, with the setter taking a BSTR by ref.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [SpecialName]
        [DispId( 1745027075 )]
        [return: MarshalAs( UnmanagedType.BStr )]
        string get_FileVersion();

        [MethodImpl( MethodImplOptions.InternalCall )]
        [SpecialName]
        [DispId( 1745027075 )]
        void set_FileVersion(
            [In][Out][MarshalAs( UnmanagedType.BStr )] ref string p0 );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [SpecialName]
        [DispId( 1745027074 )]
        [return: MarshalAs( UnmanagedType.BStr )]
        string get_VSVersion();

        [MethodImpl( MethodImplOptions.InternalCall )]
        [SpecialName]
        [DispId( 1745027074 )]
        void set_VSVersion(
            [In][Out][MarshalAs( UnmanagedType.BStr )] ref string p0 );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [SpecialName]
        [DispId( 1745027073 )]
        [return: MarshalAs( UnmanagedType.BStr )]
        string get_VSEdition();

        [MethodImpl( MethodImplOptions.InternalCall )]
        [SpecialName]
        [DispId( 1745027073 )]
        void set_VSEdition(
            [In][Out][MarshalAs( UnmanagedType.BStr )] ref string p0 );

        /// <summary>
        /// IsEnclosing_Out is a required in/out bool whose value after the call comes from the
        /// server. Callers must pass a real variable to see it, because omitting ref would discard
        /// the result.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809382 )]
        [return: MarshalAs( UnmanagedType.Interface )]
        CodeElement CEFP_FirstBelow( [In][Out][MarshalAs( UnmanagedType.Interface )] ref Document docX, [In][Out] ref bool IsEnclosing_Out,
            [In][Out][Optional][MarshalAs( UnmanagedType.Interface )][IDispatchConstant] ref TextPoint tpX,
            [In][Out][Optional][DefaultParameterValue( CEFP_MaxDepth.depthFields )] ref CEFP_MaxDepth MaxDepth );

        /// <summary>
        /// This is a read-only BSTR property, so the message text is owned and supplied by the
        /// server.
        /// </summary>
        [DispId( 1745027072 )]
        string STANDARD_SCC_MESSAGE {
            [MethodImpl( MethodImplOptions.InternalCall )]
            [DispId( 1745027072 )]
            [return: MarshalAs( UnmanagedType.BStr )]
            get;
        }

        /// <summary>
        /// Takes a ProjectItem by ref and returns a BSTR; a null reply arrives as null rather than
        /// an empty string.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809383 )]
        [return: MarshalAs( UnmanagedType.BStr )]
        string GetStatusName( [In][Out][MarshalAs( UnmanagedType.Interface )] ref ProjectItem piX );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809384 )]
        [return: MarshalAs( UnmanagedType.BStr )]
        string GetGridVisibleColumns( [In][Out][MarshalAs( UnmanagedType.IDispatch )] ref object oGrid );

        /// <summary>
        /// The key code crosses as a 16-bit short in both directions, and the server may rewrite it
        /// in place.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809385 )]
        short GetStdAsciiCode( [In][Out] ref short HookedKeyCode );

        /// <summary>
        /// ShowWarningT adds a short T next to the text that ShowWarning takes alone. Both send the
        /// detail text by ref.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809386 )]
        void ShowWarningT( [In][Out][MarshalAs( UnmanagedType.BStr )] ref string DetailText, [In][Out] ref short T );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809387 )]
        void ShowWarning( [In][Out][MarshalAs( UnmanagedType.BStr )] ref string DetailText );


        /// <summary>
        /// pos is an in/out int, so the position the caller passes may be changed by the server
        /// when the call returns.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809393 )]
        bool IsPosInString( [In][Out][MarshalAs( UnmanagedType.BStr )] ref string Line, [In][Out] ref int pos );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809394 )]
        bool IsEPInString( [In][Out][MarshalAs( UnmanagedType.Interface )] ref EditPoint epX );

        /// <summary>
        /// The count is returned as a short, so it cannot exceed 32767.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809395 )]
        short StrCount( [In][Out][MarshalAs( UnmanagedType.BStr )] ref string Line, [In][Out][MarshalAs( UnmanagedType.BStr )] ref string substring );

        /// <summary>
        /// The language string is In-only by value, while the EditPoint is by ref and may be
        /// replaced.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809396 )]
        bool IsEPInComment( [In][Out][MarshalAs( UnmanagedType.Interface )] ref EditPoint epX, [In][MarshalAs( UnmanagedType.BStr )] string Language );

        /// <summary>
        /// All three arguments are In-only by value, so this check cannot alter the caller's line,
        /// position or prefix.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809397 )]
        bool IsPosInInlineComment( [In][MarshalAs( UnmanagedType.BStr )] string Line, [In] int pos, [In][MarshalAs( UnmanagedType.BStr )] string CommentPrefix );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809398 )]
        bool IsEPInBlockComment( [In][MarshalAs( UnmanagedType.Interface )] EditPoint epX );


        /// <summary>
        /// Takes the base DTE interface, not DTE2 as the other solution-level members do, so a DTE2
        /// caller must pass it cast to DTE.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809404 )]
        bool IsVS11( [In][Out][MarshalAs( UnmanagedType.Interface )] ref DTE DTEObject );

        /// <summary>
        /// The grid, command bar and form helpers each take their control as a late-bound IDispatch
        /// object by ref. The server may therefore rebind the caller's reference.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809410 )]
        void UpdateGridVisuals( [In][Out][MarshalAs( UnmanagedType.IDispatch )] ref object grid );

        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809416 )]
        void UpdateXtremeCommandbarVisuals( [In][Out][MarshalAs( UnmanagedType.IDispatch )] ref object xcbr );

        /// <summary>
        /// The exceptions string is a BSTR passed by ref alongside the form object. Its format is
        /// defined by the server.
        /// </summary>
        [MethodImpl( MethodImplOptions.InternalCall )]
        [DispId( 1610809422 )]
        void UpdateFormVisuals( [In][Out][MarshalAs( UnmanagedType.IDispatch )] ref object f, [In][Out][MarshalAs( UnmanagedType.BStr )] ref string exceptions );
    }
}
