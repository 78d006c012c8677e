/*
 * Declares managed views of COM interfaces from one type library so C# code can call its objects:
 * a global support object that works with the Visual Studio automation model (EnvDTE documents,
 * project items, code elements and the DTE root), plus small objects for system metrics, default
 * fonts, temporary files, undo contexts and window subclassing. Each interface is ComImport, so no
 * managed code runs behind it, and the runtime forwards each call to the COM object by vtable slot
 * or by DispId. Nearly every parameter is by reference, so the callee may replace the caller's
 * values, and strings travel as BSTRs. The last interface is a dispatch-only event source, and the
 * two delegates mirror its two methods so handlers can be bound to those notifications.
 */
namespace SolvaRen
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using EnvDTE;
    using stdole;

    /// <summary>
    /// Declared with ComImport, so the runtime supplies every member; the DispIds, parameter order
    /// and marshaling attributes must match the library's type information or late-bound calls
    /// reach the wrong member or fail.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), ComImport, Guid("E1455418-3910-4655-BA91-33BEF83DD79A")]
    public partial interface _CSuppGlobal
    {
        /// <summary>
        /// Both the hMainWnd getter and setter share DispId 0x68030056, the property-get and
        /// property-put halves of one dispatch property, so their DispIds must stay equal; the same
        /// pairing holds for FileVersion, VSVersion and VSEdition.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030059)]
        short CreatePath([In, MarshalAs(UnmanagedType.BStr)] string completeDirectory);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003005a)]
        bool AreGraphicsVisible();
        /// <summary>
        /// The document goes by reference. DisplayMessage is optional, and a caller that omits it
        /// passes true; because it is In/Out, the callee may also change the flag the caller sees.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003005b)]
        bool CanModifySingleDocument([MarshalAs(UnmanagedType.Interface)] ref Document docX, [Optional, In, Out, DefaultParameterValue(true)] ref bool DisplayMessage);
        /// <summary>
        /// Takes an EnvDTE Document and an optional TextPoint and returns a CodeElement as an
        /// interface pointer. Omitting tpX passes the default marked by IDispatchConstant, and
        /// omitting MaxDepth passes CEFP_MaxDepth.depthFields.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003005c)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CodeElement CEFP([MarshalAs(UnmanagedType.Interface)] ref Document docX, [Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref TextPoint tpX, [Optional, DefaultParameterValue(CEFP_MaxDepth.depthFields)] ref CEFP_MaxDepth MaxDepth);
        /// <summary>
        /// Although declared ref, C# lets callers of a ComImport interface pass a plain value here.
        /// The compiler then supplies a temporary, so any string the callee writes back is lost to
        /// the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003005d)]
        void DebugLog([In, Out, MarshalAs(UnmanagedType.BStr)] ref string EventDescription);
        /// <summary>
        /// Both the argument and the result are BSTRs. Text is In/Out, so the caller's variable may
        /// change as well as a new string being returned.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003005e)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string DoHL([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Text);
        /// <summary>
        /// The window and device-context handles cross as 32-bit ints by reference, so only values
        /// that fit in 32 bits pass through this declaration.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003005f)]
        void DrawGrip([In, Out] ref int ClientHwnd, [In, Out] ref int ClientHDC);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030060)]
        int EstimateProjectItems([In, Out, MarshalAs(UnmanagedType.Interface)] ref ProjectItems piXs);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030061)]
        int EstimateSolutionItems([In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject);
        /// <summary>
        /// The combo box is typed only as object and marshaled as IDispatch, so no compile-time
        /// type check applies to it. When omitted, the four flags default to true, true, true and
        /// false in declaration order.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030062)]
        void FillScopeCombo([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject, [In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject, [Optional, In, Out, DefaultParameterValue(true)] ref bool AllOpenDocuments, [Optional, In, Out, DefaultParameterValue(true)] ref bool FilterByActiveProjectLang, [Optional, In, Out, DefaultParameterValue(true)] ref bool CurrentMember, [Optional, In, Out, DefaultParameterValue(false)] ref bool CurrentClass);
        /// <summary>
        /// Takes the combo object in the same IDispatch form that FillScopeCombo takes.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030063)]
        ScopeCombo GetScopeFromCombo([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject);
        /// <summary>
        /// In this dual interface the order of declarations sets the vtable slots used by
        /// early-bound calls. Members must keep their order even where a property's getter and
        /// setter sit apart, because adding or moving one member shifts every slot after it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030056)]
        int get_hMainWnd();
        /// <summary>
        /// The window handle crosses as a 32-bit int, so this declaration only carries a handle
        /// that fits in 32 bits.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030056)]
        void set_hMainWnd([In, Out] ref int p0);
        /// <summary>
        /// set_FileVersion sits here while get_FileVersion comes much later. Both carry DispId
        /// 0x68030055 but each holds its own vtable position, so neither may be moved beside the
        /// other.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030055)]
        void set_FileVersion([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030064)]
        void InitHtmlHelp();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030065)]
        void InitSuppLibrary([In, Out, MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettings_HKCU);
        /// <summary>
        /// Unlike InsureFileIsModifiable, both arguments are by-value [In] interface pointers, so
        /// nothing is written back into the caller's references.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030066)]
        bool InsureDocumentIsModifiable([In, MarshalAs(UnmanagedType.Interface)] DTE DTEObject, [In, MarshalAs(UnmanagedType.Interface)] Document docX);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030067)]
        bool InsureFileIsModifiable([In, Out, MarshalAs(UnmanagedType.Interface)] ref DTE DTEObject, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030068)]
        bool IsGrayColor();
        /// <summary>
        /// The five IsIn checks share one shape: a document by reference plus an optional
        /// VirtualPoint. Omitting vpX passes the default marked by IDispatchConstant.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030069)]
        bool IsInClass([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [Optional, In, Out, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VirtualPoint vpX);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003006a)]
        bool IsInInterface([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [Optional, In, Out, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VirtualPoint vpX);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003006b)]
        bool IsInMethod([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [Optional, In, Out, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VirtualPoint vpX);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003006c)]
        bool IsInNamespace([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [Optional, In, Out, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VirtualPoint vpX);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003006d)]
        bool IsInType([In, Out, MarshalAs(UnmanagedType.Interface)] ref Document docX, [Optional, In, Out, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref VirtualPoint vpX);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003006e)]
        void ProcessError([MarshalAs(UnmanagedType.BStr)] ref string sErrDesc, [Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string sLocation, [Optional, DefaultParameterValue(0)] ref int iLine, [Optional, DefaultParameterValue(false)] ref bool bNoMsgBox);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003006f)]
        void SetWindowOntop([In, Out] ref int hWindow);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030070)]
        void ShutdownHtmlHelp();
        /// <summary>
        /// Takes the same inputs as CEFP plus IsEnclosing_Out, a required In/Out flag placed ahead
        /// of the optional parameters, through which the callee can hand a value back. tpX and
        /// MaxDepth keep the same defaults as in CEFP.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030076)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CodeElement CEFP_FirstBelow([MarshalAs(UnmanagedType.Interface)] ref Document docX, [In, Out] ref bool IsEnclosing_Out, [Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref TextPoint tpX, [Optional, In, Out, DefaultParameterValue(CEFP_MaxDepth.depthFields)] ref CEFP_MaxDepth MaxDepth);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030077)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetStatusName([In, Out, MarshalAs(UnmanagedType.Interface)] ref ProjectItem piX);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030078)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetGridVisibleColumns([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object oGrid);
        /// <summary>
        /// Both the key code argument, passed by reference, and the result are 16-bit shorts.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030079)]
        short GetStdAsciiCode([In, Out] ref short HookedKeyCode);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003007a)]
        void ShowWarningT([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DetailText, [In, Out] ref short T);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003007b)]
        void ShowWarning([In, Out, MarshalAs(UnmanagedType.BStr)] ref string DetailText);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030055)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_FileVersion();
        /// <summary>
        /// Unlike FileVersion and hMainWnd, the VSVersion and VSEdition getters and setters are
        /// adjacent pairs, each pair sharing one DispId. Both setters take the new string by
        /// reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x6803007d)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_VSVersion();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x6803007d)]
        void set_VSVersion([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x6803007c)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string get_VSEdition();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x6803007c)]
        void set_VSEdition([In, Out, MarshalAs(UnmanagedType.BStr)] ref string p0);
    }

    /// <summary>
    /// A single-method dual interface: GetMetric takes its ESysMetric selector by reference and
    /// returns an int.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), ComImport, Guid("0664DBBE-337E-45DB-8297-EDB3BF6E0ED5")]
    public interface _CSysMetrics
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030002)]
        int GetMetric([In, Out] ref ESysMetric nIndex);
    }

    /// <summary>
    /// GetDefaultFont takes its FontType selector by value and returns a stdole StdFont, the
    /// standard OLE font object, as an interface pointer.
    /// </summary>
    [Guid("48EB8201-8696-4171-902B-26C0A67E1E73"), ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CSystemFonts
    {
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        StdFont GetDefaultFont([In] FontType WhatFont);
    }

    /// <summary>
    /// GetTempFile and GetTempPath take no arguments, and their BSTR results are converted to
    /// managed strings.
    /// </summary>
    [ComImport, Guid("3B327E40-45B6-4A40-ABCB-7B18DD3FFDEC"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CTempFile
    {
        /// <summary>
        /// Prefix and Path are both optional, In/Out BSTRs. Omitting them passes the declared
        /// default strings instead.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000c)]
        void Init([In, Out, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("???")] ref string Prefix, [In, Out, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("")] ref string Path);
        [DispId(0x6003000d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetTempFile();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000e)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetTempPath();
    }

    /// <summary>
    /// Init takes the DTE root by reference, OpenContext takes a name and a flag, and SetAborted
    /// and CloseContext take no arguments.
    /// </summary>
    [Guid("0CF5E50A-8550-422D-ADAE-66CF0339C129"), ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CUndoContext
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030014)]
        void Init([MarshalAs(UnmanagedType.Interface)] ref DTE dteMain);
        /// <summary>
        /// Strict is optional and defaults to false. Name goes as a by-reference BSTR, so the
        /// callee may replace it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030015)]
        void OpenContext([MarshalAs(UnmanagedType.BStr)] ref string Name, [Optional, DefaultParameterValue(false)] ref bool Strict);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030016)]
        void SetAborted();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030017)]
        void CloseContext();
        /// <summary>
        /// IsOpen is get-only, so it is declared with C# property syntax rather than a get_ method.
        /// As with every property here, its DispId lies in the 0x6803 range, while the methods of
        /// these dual interfaces use 0x6003.
        /// </summary>
        [DispId(0x68030018)]
        bool IsOpen { [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)] get; }
    }

    /// <summary>
    /// MsgResponse is a read-write EMsgResponse property whose getter and setter share DispId
    /// 0x68030002. Its setter takes the value by reference.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), Guid("FF4DFBA7-D8B1-4EE0-8767-20FF17F47E19")]
    public interface _ISubclass
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030002)]
        EMsgResponse get_MsgResponse();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030002)]
        void set_MsgResponse([In, Out] ref EMsgResponse p0);
        /// <summary>
        /// All four arguments go by value as 32-bit ints, so the handle, wParam and lParam carry
        /// only values that fit in 32 bits, and the int result is what the callee returns for the
        /// message.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030003)]
        int WindowProc([In] int hwnd, [In] int MessageValue, [In] int wParam, [In] int lParam);
    }

    /// <summary>
    /// InterfaceIsIDispatch makes this a dispatch-only interface whose calls go through
    /// IDispatch::Invoke by DispIds 1 and 2. Member order here therefore sets no vtable slots, and
    /// the FDual flag the other interfaces carry is absent.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), Guid("FC109814-E0F3-4FA1-A420-16E48357DECE"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __CCodeWndHandler
    {
        /// <summary>
        /// lplRetVal and msghkHwnd are In/Out by reference, so the receiver can read the incoming
        /// values and replace them for the caller. CodeWindowMessage below has the same shape
        /// without msghkHwnd.
        /// </summary>
        [DispId(1), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void CodeWindowMessageEx([In] int MsgVal, [In] int wParam, [In] int lParam, [In, Out] ref int lplRetVal, [In, Out] ref int msghkHwnd);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(2)]
        void CodeWindowMessage([In] int MsgVal, [In] int wParam, [In] int lParam, [In, Out] ref int lplRetVal);
    }

    /// <summary>
    /// The managed handler shape for CodeWindowMessage, matching its parameters one for one.
    /// lplRetVal is by reference so a handler can set the value seen by the source, and
    /// ComVisible(false) keeps this delegate type out of COM's view.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CCodeWndHandler_CodeWindowMessageEventHandler([In] int MsgVal, [In] int wParam, [In] int lParam, [In, Out] ref int lplRetVal);

    /// <summary>
    /// The managed handler shape for CodeWindowMessageEx. It adds msghkHwnd by reference to the
    /// CodeWindowMessage shape, so a handler can both read and replace it.
    /// </summary>
    [ComVisible(false)]
    public delegate void __CCodeWndHandler_CodeWindowMessageExEventHandler([In] int MsgVal, [In] int wParam, [In] int lParam, [In, Out] ref int lplRetVal, [In, Out] ref int msghkHwnd);
}
