/*
 * Declares a hidden COM interface that managed code uses to reach a COM object's shared members.
 * It covers flag and string settings, folder lookups, checks on Visual Studio automation
 * documents, text points and edit points, warnings and error reporting, help start-up and
 * shutdown, and visual updates for grids, command bars and forms passed as IDispatch objects. No
 * member has a managed body: the runtime forwards every call to the COM object through this
 * interface's GUID and slot layout. Most parameters are marked In and Out and passed by ref, so
 * the COM side may write back into the caller's variables.
 */
namespace DraraRen {
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;


    /// <summary>
    /// The GUID is the interface ID the runtime asks the COM object for when a reference is cast to
    /// this type, and ComImport marks the interface as defined outside managed code. FHidden only
    /// hides it from type browsers. With no InterfaceType attribute the interface is treated as
    /// dual, so slots follow declaration order after the IDispatch methods. Reordering, inserting
    /// or removing members, or swapping a getter with its setter, shifts every later slot and sends
    /// calls to the wrong COM method.
    /// </summary>
    [Guid("E12A726E-134E-4E76-A6A9-ED2EA39DF8F7")]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComImport()]
    public interface CSuppGlobal___v4 {

        /// <summary>
        /// Late-bound callers find a member by its DispId, so each getter and setter pair shares
        /// one ID (here 0x40030000). A C# bool in a COM signature marshals by default as
        /// VARIANT_BOOL, where -1 is true and 0 is false.
        /// </summary>
        [DispId(1073938432)]
        bool fStayStill {
            [DispId(1073938432)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            // The setter's value is marked In only, so it is copied to the COM side and nothing
            // comes back.
            [DispId(1073938432)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }

        [DispId(1073938433)]
        bool fIsInMessage {
            [DispId(1073938433)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1073938433)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            set;
        }

        /// <summary>
        /// The BStr marshaling converts the managed string to a BSTR on set and converts the
        /// returned BSTR back on get. A null string becomes a null BSTR.
        /// </summary>
        [DispId(1073938435)]
        string sTempFindDb {
            [DispId(1073938435)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1073938435)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(1073938436)]
        string sTempSpellDb {
            [DispId(1073938436)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1073938436)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(1073938437)]
        string sTempCodeADb {
            [DispId(1073938437)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
            [DispId(1073938437)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            [param: In()]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// The path is passed by value, so the caller's string is never changed. The meaning of the
        /// 16-bit result is defined by the COM object.
        /// </summary>
        [DispId(0x60030009)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short CreatePath([In()] [MarshalAs(UnmanagedType.BStr)] string completeDirectory);

        /// <summary>
        /// Only a getter is declared, so assigning this property does not compile. Adding a setter
        /// would also add a vtable slot.
        /// </summary>
        [DispId(1745027080)]
        string AppDataFolder {
            [DispId(1745027080)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }

        [DispId(1745027079)]
        string MyCsDocsFolder {
            [DispId(1745027079)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }

        [DispId(0x6003000a)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool AreGraphicsVisible();

        /// <summary>
        /// Both arguments are In/Out by ref, so the COM side may replace the caller's document
        /// reference or flag. DisplayMessage is optional with a default of true, and C# lets COM
        /// callers omit it and drop ref on the remaining arguments.
        /// </summary>
        [DispId(0x6003000b)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool CanModifySingleDocument([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In()] [Out()] [DefaultParameterValue(true)] [Optional()] ref bool DisplayMessage);

        /// <summary>
        /// Omitting tpX passes an IDispatch constant rather than a literal default. Omitting
        /// MaxDepth passes CEFP_MaxDepth.depthFields. Both still travel by ref, so the returned
        /// element and any written-back arguments must be read after the call.
        /// </summary>
        [DispId(0x6003000c)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        EnvDTE.CodeElement CEFP([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant()] ref EnvDTE.TextPoint tpX, [In()] [Out()] [DefaultParameterValue(DraraRen.CEFP_MaxDepth.depthFields)] [Optional()] ref DraraRen.CEFP_MaxDepth MaxDepth);

        /// <summary>
        /// Because the text is passed by ref, a caller from C# needs a variable rather than a
        /// literal unless it uses the COM rule that allows dropping ref.
        /// </summary>
        [DispId(0x6003000d)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DebugLog([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string EventDescription);

        /// <summary>
        /// Results may arrive both as the returned BSTR and through the by-ref Text argument, which
        /// the callee may overwrite.
        /// </summary>
        [DispId(0x6003000e)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string DoHL([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string Text);

        /// <summary>
        /// The window and device-context handles are 32-bit ints passed by ref.
        /// </summary>
        [DispId(0x6003000f)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void DrawGrip([In()] [Out()] ref int ClientHwnd, [In()] [Out()] ref int ClientHDC);

        /// <summary>
        /// The count comes back as a 32-bit int, and the by-ref collection argument may be replaced
        /// by the callee.
        /// </summary>
        [DispId(0x60030010)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int EstimateProjectItems([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItems piXs);

        [DispId(0x60030011)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int EstimateSolutionItems([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject);

        /// <summary>
        /// The combo box is typed as a plain IDispatch object, so any COM object exposing IDispatch
        /// is accepted and its members are reached late-bound. All four flags default to true, so a
        /// call passing only the combo and DTE objects behaves as if all four were true.
        /// </summary>
        [DispId(0x60030012)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void FillScopeCombo([In()] [Out()] [MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject, [In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [In()] [Out()] [DefaultParameterValue(true)] [Optional()] ref bool AllOpenDocuments, [In()] [Out()] [DefaultParameterValue(true)] [Optional()] ref bool FilterByActiveProjectLang, [In()] [Out()] [DefaultParameterValue(true)] [Optional()] ref bool CurrentMember, [In()] [Out()] [DefaultParameterValue(true)] [Optional()] ref bool CurrentClass);

        /// <summary>
        /// Reads back a ScopeCombo value from the same kind of IDispatch combo object that
        /// FillScopeCombo takes.
        /// </summary>
        [DispId(0x60030013)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        DraraRen.ScopeCombo GetScopeFromCombo([In()] [Out()] [MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject);

        /// <summary>
        /// The SpecialName accessor pair shares DispId 1745027078 (0x68030006). The setter takes
        /// its value by ref, which a C# property cannot express, so the pair is declared as two
        /// methods. The getter stays first to keep the slot order.
        /// </summary>
        [DispId(1745027078)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName()]
        int get_hMainWnd();

        /// <summary>
        /// The handle is passed by ref, so a literal cannot be passed directly, and the callee may
        /// change the variable.
        /// </summary>
        [DispId(1745027078)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName()]
        void set_hMainWnd([In()] [Out()] ref int p0);

        /// <summary>
        /// Read-only access to a help object typed as an interface. The returned reference is a COM
        /// wrapper, not a managed instance.
        /// </summary>
        [DispId(1745027077)]
        DraraRen.CHtmlHelp htmlhelp {
            [DispId(1745027077)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }

        [DispId(0x60030014)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void InitHtmlHelp();

        /// <summary>
        /// Takes the settings object by ref, so the callee may swap the caller's reference.
        /// </summary>
        [DispId(0x60030015)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void InitSuppLibrary([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref DraraRen.CAppSettings AppSettings_HKCU);

        /// <summary>
        /// Unlike InsureFileIsModifiable just below, both arguments here are In by value, so the
        /// caller's references are never replaced.
        /// </summary>
        [DispId(0x60030016)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool InsureDocumentIsModifiable([In()] [MarshalAs(UnmanagedType.Interface)] EnvDTE80.DTE2 DTEObject, [In()] [MarshalAs(UnmanagedType.Interface)] EnvDTE.Document docX);

        /// <summary>
        /// The file name is In/Out by ref, so any change the COM side makes to it is seen by the
        /// caller after the call.
        /// </summary>
        [DispId(0x60030017)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool InsureFileIsModifiable([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string FileName);

        [DispId(0x60030018)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsGrayColor();

        /// <summary>
        /// This method and the four after it share one signature. The document is by ref and vpX is
        /// optional; omitting vpX passes an IDispatch constant.
        /// </summary>
        [DispId(0x60030019)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsInClass([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant()] ref EnvDTE.VirtualPoint vpX);

        [DispId(0x6003001a)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsInInterface([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant()] ref EnvDTE.VirtualPoint vpX);

        [DispId(0x6003001b)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsInMethod([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant()] ref EnvDTE.VirtualPoint vpX);

        [DispId(0x6003001c)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsInNamespace([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant()] ref EnvDTE.VirtualPoint vpX);

        [DispId(0x6003001d)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsInType([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant()] ref EnvDTE.VirtualPoint vpX);

        [DispId(0x6003001e)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ProcessError([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string sErrDesc, [In()] [Out()] [DefaultParameterValue("")] [Optional()] [MarshalAs(UnmanagedType.BStr)] ref string sLocation, [In()] [Out()] [DefaultParameterValue(0)] [Optional()] ref int iLine, [In()] [Out()] [DefaultParameterValue(true)] [Optional()] ref bool bNoMsgBox);

        /// <summary>
        /// The window handle is a 32-bit int passed by ref, like the handles in DrawGrip.
        /// </summary>
        [DispId(0x6003001f)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void SetWindowOntop([In()] [Out()] ref int hWindow);

        [DispId(0x60030020)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ShutdownHtmlHelp();

        /// <summary>
        /// Returns an interface from the logger's own interop assembly, which must be referenced
        /// for this type to load.
        /// </summary>
        [DispId(1745027076)]
        AxVisualLogger.VisualLogger VLogger {
            [DispId(1745027076)]
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// Getter of a read/write pair sharing DispId 1745027075. The setter below takes its value
        /// by ref, so both are declared as methods. The same pattern repeats for VSVersion and
        /// VSEdition.
        /// </summary>
        [DispId(1745027075)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName()]
        string get_FileVersion();

        [DispId(1745027075)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName()]
        void set_FileVersion([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);

        [DispId(1745027074)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName()]
        string get_VSVersion();

        [DispId(1745027074)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName()]
        void set_VSVersion([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);

        [DispId(1745027073)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName()]
        string get_VSEdition();

        [DispId(1745027073)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [SpecialName()]
        void set_VSEdition([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string p0);

        /// <summary>
        /// IsEnclosing_Out is required and by ref, so the caller must supply a bool variable to
        /// receive it. tpX and MaxDepth keep the same optional defaults as CEFP.
        /// </summary>
        [DispId(0x60030026)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        EnvDTE.CodeElement CEFP_FirstBelow([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In()] [Out()] ref bool IsEnclosing_Out, [In()] [Out()] [Optional()] [MarshalAs(UnmanagedType.Interface)] [IDispatchConstant()] ref EnvDTE.TextPoint tpX, [In()] [Out()] [DefaultParameterValue(DraraRen.CEFP_MaxDepth.depthFields)] [Optional()] ref DraraRen.CEFP_MaxDepth MaxDepth);

        /// <summary>
        /// Read-only BSTR property; assignment does not compile.
        /// </summary>
        [DispId(1745027072)]
        string STANDARD_SCC_MESSAGE {
            [DispId(1745027072)]
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// Returns a BSTR for the given project item, which is passed by ref and may be replaced.
        /// </summary>
        [DispId(0x60030027)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string GetStatusName([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);

        /// <summary>
        /// Takes the grid late-bound as IDispatch and returns its result as a single BSTR.
        /// </summary>
        [DispId(0x60030028)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        string GetGridVisibleColumns([In()] [Out()] [MarshalAs(UnmanagedType.IDispatch)] ref object oGrid);

        /// <summary>
        /// Both the hooked key code and the result are 16-bit shorts, limited to -32768 through
        /// 32767 on the managed side.
        /// </summary>
        [DispId(0x60030029)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short GetStdAsciiCode([In()] [Out()] ref short HookedKeyCode);

        /// <summary>
        /// T is a 16-bit short passed by ref alongside the detail text.
        /// </summary>
        [DispId(0x6003002a)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ShowWarningT([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string DetailText, [In()] [Out()] ref short T);

        [DispId(0x6003002b)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void ShowWarning([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string DetailText);

        /// <summary>
        /// The position is an int passed by ref, so the callee may move the caller's value.
        /// </summary>
        [DispId(0x60030031)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsPosInString([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string Line, [In()] [Out()] ref int pos);

        [DispId(0x60030032)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsEPInString([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.EditPoint epX);

        /// <summary>
        /// The count is returned as a short, so it cannot exceed 32767 on the managed side.
        /// </summary>
        [DispId(0x60030033)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        short StrCount([In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string Line, [In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string substring);

        /// <summary>
        /// The edit point is by ref, but Language is In by value and is never written back.
        /// </summary>
        [DispId(0x60030034)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsEPInComment([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.EditPoint epX, [In()] [MarshalAs(UnmanagedType.BStr)] string Language);

        /// <summary>
        /// All three arguments are In by value, so literals can be passed and nothing returns
        /// except the bool.
        /// </summary>
        [DispId(0x60030035)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsPosInInlineComment([In()] [MarshalAs(UnmanagedType.BStr)] string Line, [In()] int pos, [In()] [MarshalAs(UnmanagedType.BStr)] string CommentPrefix);

        /// <summary>
        /// The edit point is passed by value here, unlike IsEPInString and IsEPInComment.
        /// </summary>
        [DispId(0x60030036)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsEPInBlockComment([In()] [MarshalAs(UnmanagedType.Interface)] EnvDTE.EditPoint epX);

        /// <summary>
        /// Takes EnvDTE.DTE, not EnvDTE80.DTE2 like the other methods, so a DTE2 reference needs
        /// casting to DTE before the call.
        /// </summary>
        [DispId(0x6003003c)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool IsVS11([In()] [Out()] [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject);

        /// <summary>
        /// The grid is taken as IDispatch, so the COM side reaches its members late-bound.
        /// </summary>
        [DispId(0x60030042)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void UpdateGridVisuals([In()] [Out()] [MarshalAs(UnmanagedType.IDispatch)] ref object grid);

        /// <summary>
        /// The command bar is taken the same late-bound way as the grid.
        /// </summary>
        [DispId(0x60030048)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void UpdateXtremeCommandbarVisuals([In()] [Out()] [MarshalAs(UnmanagedType.IDispatch)] ref object xcbr);

        /// <summary>
        /// The form is late-bound IDispatch, and exceptions is a BSTR passed by ref that the callee
        /// may change.
        /// </summary>
        [DispId(0x6003004e)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void UpdateFormVisuals([In()] [Out()] [MarshalAs(UnmanagedType.IDispatch)] ref object f, [In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string exceptions);
    }
}
