/*
 * Declares managed bindings for two COM components so C# code can create and call them: a splash
 * object with init, show, progress and close calls, and a global helper object whose members take
 * Visual Studio automation objects (documents, text and edit points, project items, the DTE),
 * window handles and late-bound UI objects. Each component has an interface that fixes member
 * order and dispatch IDs, and an extern class whose InternalCall members the runtime forwards to
 * the COM object created from the class GUID. A CoClass-tagged interface lets `new` on that
 * interface produce the class. No member has a managed body, so every result comes from the COM
 * server, and the GUIDs, DispIds and member order must stay in step with it.
 */
namespace DraraRen
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The interface CSplash.
    /// </summary>
    [ComImport()]
    [TypeLibType(4112)]
    [Guid("23BA9EE6-4513-40AF-8048-760C5F5532ED")]
    public interface CSplash
    {
        /// <summary>
        /// TypeLibType(4112) is FDispatchable plus FHidden. With no InterfaceType attribute, the
        /// runtime treats a ComImport interface as dual, so members take vtable slots in the order
        /// written: Init, Shutdown, Show, CloseIt, Inc. Inserting or reordering members shifts
        /// those slots and sends early-bound calls to a different COM method. Both Init arguments
        /// are marshalled as IDispatch pointers, so each object passed must be exposable through
        /// IDispatch.
        /// </summary>
        [DispId(0x60030000)]
        void Init(
            [In, MarshalAs(UnmanagedType.IDispatch)] object obj1,
            [In, MarshalAs(UnmanagedType.IDispatch)] object obj2);

        /// <summary>
        /// No PreserveSig is set anywhere in these declarations, so a failing HRESULT from the COM
        /// side is raised as an exception rather than returned; callers of Shutdown and every other
        /// member here see errors that way.
        /// </summary>
        [DispId(0x60030001)]
        void Shutdown();

        /// <summary>
        /// Show takes no arguments; the DispId values in this interface are repeated member for
        /// member on CSplashClass, and both must change together.
        /// </summary>
        [DispId(0x60030002)]
        void Show();

        /// <summary>
        /// CloseIt is a separate slot from Shutdown, each with its own DispId, so the two calls
        /// reach different COM methods.
        /// </summary>
        [DispId(0x60030003)]
        void CloseIt();

        /// <summary>
        /// Text goes out as a BSTR for the call only, because it is In and not ref. Step is a
        /// 16-bit short, so a wider value must be narrowed by the caller first; for example, an int
        /// of 40000 does not convert implicitly and lies outside the short range.
        /// </summary>
        [DispId(0x60030004)]
        void Inc(
            [In, MarshalAs(UnmanagedType.BStr)] string Text,
            [In] short Step);
    }

    /// <summary>
    /// The class CSplashClass.
    /// </summary>
    [ComImport()]
    [Guid("23BA9EE6-4513-40AF-8048-760C5F5532ED")]
    [CoClass(typeof(CSplashClass))]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public interface _CSplash : CSplash
    {
    }

    /// <summary>
    /// The CSplashClass class.
    /// </summary>
    [ComImport()]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("520FC0C8-8566-4B98-B4B6-3077FDFABAE0")]
    [ClassInterface(ClassInterfaceType.None)]
    public class CSplashClass : _CSplash, CSplash
    {
        /// <summary>
        /// Every member of this class is virtual extern with InternalCall, and the runtime routes
        /// each call to the COM object created from this class GUID, which differs from the
        /// interface GUID. Because _CSplash carries CoClass pointing here, `new _CSplash()` yields
        /// an instance of this class. The class implements both _CSplash and CSplash, so one object
        /// serves either interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030000)]
        public virtual extern void Init(
            [In, MarshalAs(UnmanagedType.IDispatch)] object obj1,
            [In, MarshalAs(UnmanagedType.IDispatch)] object obj2);

        /// <summary>
        /// Shutdown keeps the same DispId as on the CSplash interface, so a late-bound call reaches
        /// the same COM method as an early-bound one.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030001)]
        public virtual extern void Shutdown();

        /// <summary>
        /// Show has no parameters to marshal; only the DispId and the InternalCall routing matter
        /// here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030002)]
        public virtual extern void Show();

        /// <summary>
        /// CloseIt mirrors the interface signature exactly; any change to its parameters must be
        /// made on CSplash as well.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030003)]
        public virtual extern void CloseIt();

        /// <summary>
        /// Inc repeats the BStr and short marshalling of the interface, so strings and steps cross
        /// the COM boundary the same way on either path.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030004)]
        public virtual extern void Inc(
            [In, MarshalAs(UnmanagedType.BStr)] string Text,
            [In] short Step);
    }

    /// <summary>
    /// The interface _CSuppGlobal, which holds the members of CSuppGlobal (its coclass interface).
    /// </summary>
    [ComImport()]
    [TypeLibType(4304)]
    [Guid("1048E676-19EE-4E9D-85F5-A942BEC2A9E6")]
    public partial interface _CSuppGlobal


    {
        /// <summary>
        /// TypeLibType(4304) is FDispatchable, FNonExtensible, FDual and FHidden together. Members
        /// occupy vtable slots in declaration order, including the property accessors further down.
        /// CreatePath returns a 16-bit short, and completeDirectory is In only, so the caller's
        /// string is never updated.
        /// </summary>
        [DispId(0x60030009)]
        short CreatePath(
            [In, MarshalAs(UnmanagedType.BStr)] string completeDirectory);

        /// <summary>
        /// No arguments; the bool result crosses the boundary through the default Boolean
        /// marshalling of COM interop.
        /// </summary>
        [DispId(0x6003000A)]
        bool AreGraphicsVisible();

        /// <summary>
        /// docX is passed by reference, so the COM side may replace the caller's Document
        /// reference. DisplayMessage is marshalled as VARIANT_BOOL (true is -1, false is 0) and
        /// defaults to true. Because this is a ComImport interface, C# lets callers omit ref
        /// optional arguments, and the compiler then passes a temporary holding true.
        /// </summary>
        [DispId(0x6003000B)]
        bool CanModifySingleDocument(
            [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX,
            [In, Out, MarshalAs(UnmanagedType.VariantBool), Optional, DefaultParameterValue(true)] ref bool DisplayMessage);

        /// <summary>
        /// Returns a CodeElement interface pointer. tpX is optional and MaxDepth defaults to
        /// CEFP_MaxDepth.depthFields; a call that passes only docX uses that depth. MaxDepth is
        /// In/Out, so the COM side may write a different depth back into the caller's variable.
        /// </summary>
        [DispId(0x6003000C)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.CodeElement CEFP([
            MarshalAs(UnmanagedType.Interface)
        ] ref EnvDTE.Document docX, [
            Optional,
            MarshalAs(UnmanagedType.Interface)
        ] ref EnvDTE.TextPoint tpX, [
                In,
                Out,
                Optional,
                DefaultParameterValue(CEFP_MaxDepth.depthFields)
        ] ref CEFP_MaxDepth MaxDepth);

        /// <summary>
        /// EventDescription is an In/Out BSTR by reference, so the COM side may rewrite it. If a
        /// caller passes a literal without ref, which C# allows for COM calls, the compiler uses a
        /// temporary and any rewrite is lost.
        /// </summary>
        [DispId(0x6003000D)]
        void DebugLog(
                [
            In
            , Out
            , MarshalAs(UnmanagedType.BStr)
        ]
        ref string EventDescription);

        /// <summary>
        /// Two outputs are possible: the returned BSTR and the by-ref Text, which the COM side may
        /// also change.
        /// </summary>
        [DispId(0x6003000E)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string DoHL([
            In
            ,Out
            ,MarshalAs(UnmanagedType.BStr)
        ] 
        ref string Text);

        /// <summary>
        /// Both handles are 32-bit ints passed by reference, and either may be written back after
        /// the call.
        /// </summary>
        [DispId(0x6003000F)]
        void DrawGrip([
            In, Out
        ] ref int ClientHwnd,[
            In, Out
        ] ref int ClientHDC);

        /// <summary>
        /// Returns a 32-bit count. piXs is In/Out by reference, so the caller's ProjectItems
        /// reference can be replaced.
        /// </summary>
        [DispId(0x60030010)]
        int EstimateProjectItems([
            In,Out
            ,MarshalAs(UnmanagedType.Interface)
        ] ref EnvDTE.ProjectItems piXs);

        /// <summary>
        /// Takes the DTE2 automation root by reference and returns a 32-bit int.
        /// </summary>
        [DispId(0x60030011)]
        int EstimateSolutionItems(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject);

        /// <summary>
        /// The combo box travels as a late-bound IDispatch object. All four flags are optional
        /// VARIANT_BOOLs defaulting to true, so FillScopeCombo(ref combo, ref dte) behaves as if
        /// all four were passed as true. Any flag may be written back, because each is In/Out.
        /// </summary>
        [DispId(0x60030012)]
        void FillScopeCombo(
            [In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject,
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, [
                In, Out, MarshalAs(UnmanagedType.VariantBool), Optional, DefaultParameterValue(true)
            ] ref bool AllOpenDocuments, [
            In, Out, MarshalAs(UnmanagedType.VariantBool), Optional, DefaultParameterValue(true)
        ] ref bool FilterByActiveProjectLang, [
            In, Out, MarshalAs(UnmanagedType.VariantBool), Optional, DefaultParameterValue(true)
        ] ref bool CurrentMember, [
                In, Out, MarshalAs(UnmanagedType.VariantBool), Optional, DefaultParameterValue(true)
        ] ref bool CurrentClass);

        /// <summary>
        /// Takes the same IDispatch combo argument shape as FillScopeCombo and returns a ScopeCombo
        /// value.
        /// </summary>
        [DispId(0x60030013)]
        ScopeCombo GetScopeFromCombo([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject);

        /// <summary>
        /// A property with get and set takes two vtable slots at this point in the order, between
        /// GetScopeFromCombo and InitHtmlHelp. Its DispId falls in the 0x6803 range shared with the
        /// other properties. The value is a 32-bit int.
        /// </summary>
        [DispId(0x68030006)]
        int hMainWnd { get; set; }

        /// <summary>
        /// No arguments and no result; ShutdownHtmlHelp further down is the matching no-argument
        /// call.
        /// </summary>
        [DispId(0x60030014)]
        void InitHtmlHelp();

        /// <summary>
        /// AppSettings_HKCU is a CAppSettings interface pointer passed In/Out by reference, so the
        /// COM side may hand back a different object.
        /// </summary>
        [DispId(0x60030015)]
        void InitSuppLibrary(
                [
            In, Out, MarshalAs(UnmanagedType.Interface)
        ]
        ref CAppSettings AppSettings_HKCU);

        /// <summary>
        /// Unlike InsureFileIsModifiable, both arguments here are In by value, so neither the DTE2
        /// nor the Document reference can be replaced by the call.
        /// </summary>
        [DispId(0x60030016)]
        bool InsureDocumentIsModifiable([
            In, MarshalAs(UnmanagedType.Interface)
        ] EnvDTE80.DTE2 DTEObject, [
                In, MarshalAs(UnmanagedType.Interface)
        ] EnvDTE.Document docX);

        /// <summary>
        /// Both arguments are In/Out by reference, so FileName and the DTE2 reference may come back
        /// changed after the call.
        /// </summary>
        [DispId(0x60030017)]
        bool InsureFileIsModifiable(
                [
            In, Out, MarshalAs(UnmanagedType.Interface)
        ]
        ref EnvDTE80.DTE2 DTEObject, [
            In, Out, MarshalAs(UnmanagedType.BStr)
        ]
        ref string FileName);

        /// <summary>
        /// No arguments; returns a bool through default COM Boolean marshalling.
        /// </summary>
        [DispId(0x60030018)]
        bool IsGrayColor();

        /// <summary>
        /// IsInClass, IsInInterface, IsInMethod, IsInNamespace and IsInType share one shape: a
        /// Document by reference and an optional VirtualPoint by reference. The five differ only in
        /// DispId and vtable slot.
        /// </summary>
        [DispId(0x60030019)]
        bool IsInClass([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.VirtualPoint vpX);

        [DispId(0x6003001A)]
        bool IsInInterface([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.VirtualPoint vpX);

        [DispId(0x6003001B)]
        bool IsInMethod([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [In, Out, Optional, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.VirtualPoint vpX);

        /// <summary>
        /// Same parameter shape as IsInClass; vpX may be omitted by C# callers because the
        /// parameter is Optional.
        /// </summary>
        [DispId(0x6003001C)]
        bool IsInNamespace([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, [
                In, Out, Optional, MarshalAs(UnmanagedType.Interface)
        ] ref EnvDTE.VirtualPoint vpX);

        [DispId(0x6003001D)]
        bool IsInType([
            In, Out, MarshalAs(UnmanagedType.Interface)
        ] ref EnvDTE.Document docX, [
                In, Out, Optional, MarshalAs(UnmanagedType.Interface)
        ] ref EnvDTE.VirtualPoint vpX);

        [DispId(0x6003001E)]
        void ProcessError(
                [
            MarshalAs(UnmanagedType.BStr)
        ]
        ref string sErrDesc, [
            Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)
        ] ref string sLocation, [
            In, Out, Optional, DefaultParameterValue(0)
        ] ref int iLine,[
            In, Out, MarshalAs(UnmanagedType.VariantBool), Optional, DefaultParameterValue(true)
        ] 
        ref bool bNoMsgBox);

        /// <summary>
        /// hWindow is a 32-bit int passed by reference and may be written back.
        /// </summary>
        [DispId(0x6003001F)]
        void SetWindowOntop(
                [
            In, Out
        ]
        ref int hWindow);

        [DispId(0x60030020)]
        void ShutdownHtmlHelp();

        /// <summary>
        /// FileVersion, VSVersion and VSEdition are string properties whose getter result and
        /// setter value are both marshalled as BSTR. Each accessor adds a vtable slot in the
        /// written order.
        /// </summary>
        [DispId(0x68030003)]
        string FileVersion
        {
            [return:
                MarshalAs(UnmanagedType.BStr)]
            get; [param:
                MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(0x68030002)]
        string VSVersion
        {
            [return:
                MarshalAs(UnmanagedType.BStr)]
            get; [param:
                MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(0x68030001)]
        string VSEdition
        {
            [return:
                MarshalAs(UnmanagedType.BStr)]
            get; [param:
                MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Required and optional parameters are mixed: IsEnclosing_Out is a required In/Out bool
        /// placed before the optional tpX and MaxDepth. It gives the COM side a second output
        /// besides the returned CodeElement. MaxDepth defaults to depthFields, as in CEFP.
        /// </summary>
        [DispId(0x60030026)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.CodeElement CEFP_FirstBelow(
            [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX, 
            [In, Out] ref bool IsEnclosing_Out,
            [Optional, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextPoint tpX, 
            [In, Out, Optional, DefaultParameterValue(CEFP_MaxDepth.depthFields)] ref CEFP_MaxDepth MaxDepth);

        /// <summary>
        /// Takes a ProjectItem by reference and returns a BSTR string.
        /// </summary>
        [DispId(0x60030027)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetStatusName([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);

        /// <summary>
        /// The grid is passed as a late-bound IDispatch object by reference, and the result comes
        /// back as a BSTR.
        /// </summary>
        [DispId(0x60030028)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetGridVisibleColumns([In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object oGrid);

        /// <summary>
        /// Takes a 16-bit key code by reference and returns a 16-bit short; the input may also be
        /// changed in place.
        /// </summary>
        [DispId(0x60030029)]
        short GetStdAsciiCode([In, Out] ref short HookedKeyCode);

        /// <summary>
        /// ShowWarningT requires both arguments. ShowWarning takes only an optional DetailText with
        /// a default of "", so the two methods have separate DispIds and slots.
        /// </summary>
        [DispId(0x6003002A)]
        void ShowWarningT(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string DetailText, 
            [In, Out] ref short T);

        [DispId(0x6003002B)]
        void ShowWarning([In, Out, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("")] ref string DetailText);

        /// <summary>
        /// Line and pos are both passed In/Out by reference, unlike IsPosInInlineComment, which
        /// takes its line and position by value.
        /// </summary>
        [DispId(0x60030031)]
        bool IsPosInString([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Line, [In, Out] ref int pos);

        [DispId(0x60030032)]
        bool IsEPInString(
                [
            In, Out, MarshalAs(UnmanagedType.Interface)
        ]
        ref EnvDTE.EditPoint epX);

        /// <summary>
        /// Returns a 16-bit short; Line and substring are In/Out BSTRs, so either may come back
        /// changed.
        /// </summary>
        [DispId(0x60030033)]
        short StrCount(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Line, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string substring);

        /// <summary>
        /// epX is In/Out by reference, while Language is an In-only BSTR that the caller never sees
        /// updated.
        /// </summary>
        [DispId(0x60030034)]
        bool IsEPInComment([
            In, Out, MarshalAs(UnmanagedType.Interface)
        ] ref EnvDTE.EditPoint epX, [
                In, MarshalAs(UnmanagedType.BStr)
        ] string Language);

        /// <summary>
        /// All three parameters are In by value, so nothing is written back to the caller.
        /// </summary>
        [DispId(0x60030035)]
        bool IsPosInInlineComment(
                [
            In, MarshalAs(UnmanagedType.BStr)
        ]
        string Line,
            [In] int pos, 
            [In, MarshalAs(UnmanagedType.BStr)] string CommentPrefix);

        [DispId(0x60030036)]
        bool IsEPInBlockComment([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.EditPoint epX);

        /// <summary>
        /// Takes EnvDTE.DTE rather than the EnvDTE80.DTE2 used by the other members, and passes it
        /// by reference.
        /// </summary>
        [DispId(0x6003003C)]
        bool IsVS11([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject);

        /// <summary>
        /// UpdateGridVisuals, UpdateXtremeCommandbarVisuals and UpdateFormVisuals each take a
        /// late-bound IDispatch object by reference. UpdateFormVisuals also takes an In/Out BSTR.
        /// </summary>
        [DispId(0x60030042)]
        void UpdateGridVisuals(
                [
            In, Out, MarshalAs(UnmanagedType.IDispatch)
        ]
        ref object grid);

        [DispId(0x60030048)]
        void UpdateXtremeCommandbarVisuals(
                [
            In, Out, MarshalAs(UnmanagedType.IDispatch)
        ]
        ref object xcbr);

        [DispId(0x6003004E)]
        void UpdateFormVisuals(
            [In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object f,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string exceptions);
    }

    /// <summary>
    /// The class CSuppGlobalClass.
    /// </summary>

    [ComImport()]
    [Guid("C99D1520-536A-45CC-BFE5-68676BF5C40B")]
    [ClassInterface(ClassInterfaceType.None)]

    [TypeLibType(TypeLibTypeFlags.FAppObject | TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FPreDeclId)]
    public partial class CSuppGlobalClass : _CSuppGlobal, CSuppGlobal
    {
        /// <summary>
        /// TypeLibType here combines FAppObject, FCanCreate and FPreDeclId. Each member is a
        /// virtual extern InternalCall that the runtime forwards to the COM object for this class
        /// GUID. Each DispId and signature repeats its counterpart on _CSuppGlobal, so an edit to
        /// either side must be mirrored on the other.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030009)]
        public virtual extern short CreatePath(
            [In, MarshalAs(UnmanagedType.BStr)] string completeDirectory);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000A)]
        public virtual extern bool AreGraphicsVisible();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000B)]
        public virtual extern bool CanModifySingleDocument(
            [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX,
            [In, Out, Optional, DefaultParameterValue(true)] ref bool DisplayMessage);

        /// <summary>
        /// On this class, tpX also carries IDispatchConstant, which the interface declaration of
        /// CEFP does not. The DispId and the depthFields default match the interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000C)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.CodeElement CEFP(
            [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX,
            [Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.TextPoint tpX,
            [In, Out, Optional, DefaultParameterValue(CEFP_MaxDepth.depthFields)] ref CEFP_MaxDepth MaxDepth);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000D)]
        public virtual extern void DebugLog(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string EventDescription);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000E)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string DoHL(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Text);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003000F)]
        public virtual extern void DrawGrip(
            [In, Out] ref int ClientHwnd,
            [In, Out] ref int ClientHDC);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030010)]
        public virtual extern int EstimateProjectItems(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItems piXs);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030011)]
        public virtual extern int EstimateSolutionItems(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030012)]
        public virtual extern void FillScopeCombo(
            [In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject,
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject,
            [In, Out, Optional, DefaultParameterValue(true)] ref bool AllOpenDocuments,
            [In, Out, Optional, DefaultParameterValue(true)] ref bool FilterByActiveProjectLang,
            [In, Out, Optional, DefaultParameterValue(true)] ref bool CurrentMember,
            [In, Out, Optional, DefaultParameterValue(true)] ref bool CurrentClass);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030013)]
        public virtual extern ScopeCombo GetScopeFromCombo(
            [In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object ComboBoxObject);

        /// <summary>
        /// For properties, InternalCall sits on each accessor rather than on the property, because
        /// the get and set are separate calls into the COM object.
        /// </summary>
        [DispId(0x68030006)]
        public virtual extern int hMainWnd
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            set;
        }

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030014)]
        public virtual extern void InitHtmlHelp();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030015)]
        public virtual extern void InitSuppLibrary(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref CAppSettings AppSettings_HKCU);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030016)]
        public virtual extern bool InsureDocumentIsModifiable(
            [In, MarshalAs(UnmanagedType.Interface)] EnvDTE80.DTE2 DTEObject,
            [In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document docX);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030017)]
        public virtual extern bool InsureFileIsModifiable(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030018)]
        public virtual extern bool IsGrayColor();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030019)]
        public virtual extern bool IsInClass(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX,
            [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.VirtualPoint vpX);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003001A)]
        public virtual extern bool IsInInterface(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX,
            [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.VirtualPoint vpX);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003001B)]
        public virtual extern bool IsInMethod(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX,
            [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.VirtualPoint vpX);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003001C)]
        public virtual extern bool IsInNamespace(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX,
            [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.VirtualPoint vpX);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003001D)]
        public virtual extern bool IsInType(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX,
            [In, Out, Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.VirtualPoint vpX);

        /// <summary>
        /// The defaults here match the interface, so omitted arguments resolve to the same values
        /// whether the call goes through the class or through _CSuppGlobal.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003001E)]
        public virtual extern void ProcessError(
            [MarshalAs(UnmanagedType.BStr)] ref string sErrDesc,
            [Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string sLocation,
            [In, Out, Optional, DefaultParameterValue(0)] ref int iLine,
            [In, Out, Optional, DefaultParameterValue(true)] ref bool bNoMsgBox);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003001F)]
        public virtual extern void SetWindowOntop(
            [In, Out] ref int hWindow);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030020)]
        public virtual extern void ShutdownHtmlHelp();

        [DispId(0x68030003)]
        public virtual extern string FileVersion
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(0x68030002)]
        public virtual extern string VSVersion
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(0x68030001)]
        public virtual extern string VSEdition
        {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// The parameter order (document, enclosing flag, optional point, optional depth) must stay
        /// identical to the interface, because positional COM arguments are matched by position.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030026)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern EnvDTE.CodeElement CEFP_FirstBelow(
            [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document docX,
            [In, Out] ref bool IsEnclosing_Out,
            [Optional, MarshalAs(UnmanagedType.Interface), IDispatchConstant] ref EnvDTE.TextPoint tpX,
            [In, Out, Optional, DefaultParameterValue(CEFP_MaxDepth.depthFields)] ref CEFP_MaxDepth MaxDepth);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030027)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetStatusName(
            [MarshalAs(UnmanagedType.Interface)] ref EnvDTE.ProjectItem piX);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030028)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetGridVisibleColumns(
            [In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object oGrid);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030029)]
        public virtual extern short GetStdAsciiCode(
            [In, Out] ref short HookedKeyCode);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003002A)]
        public virtual extern void ShowWarningT(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string DetailText,
            [In, Out] ref short T);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003002B)]
        public virtual extern void ShowWarning(
            [In, Out, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("")] ref string DetailText);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030031)]
        public virtual extern bool IsPosInString(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Line,
            [In, Out] ref int pos);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030032)]
        public virtual extern bool IsEPInString(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.EditPoint epX);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030033)]
        public virtual extern short StrCount(
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Line,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string substring);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030034)]
        public virtual extern bool IsEPInComment(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.EditPoint epX,
            [In, MarshalAs(UnmanagedType.BStr)] string Language);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030035)]
        public virtual extern bool IsPosInInlineComment(
            [In, MarshalAs(UnmanagedType.BStr)] string Line,
            [In] int pos,
            [In, MarshalAs(UnmanagedType.BStr)] string CommentPrefix);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030036)]
        public virtual extern bool IsEPInBlockComment(
            [In, MarshalAs(UnmanagedType.Interface)] EnvDTE.EditPoint epX);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003003C)]
        public virtual extern bool IsVS11(
            [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030042)]
        public virtual extern void UpdateGridVisuals(
            [In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object grid);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60030048)]
        public virtual extern void UpdateXtremeCommandbarVisuals(
            [In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object xcbr);

        /// <summary>
        /// UpdateFormVisuals ends the member list; any new member added to _CSuppGlobal needs a
        /// matching virtual extern here with the same DispId.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6003004E)]
        public virtual extern void UpdateFormVisuals(
            [In, Out, MarshalAs(UnmanagedType.IDispatch)] ref object f,
            [In, Out, MarshalAs(UnmanagedType.BStr)] ref string exceptions);
    }

    /// <summary>
    /// The CoClass attribute maps new CSuppGlobal() to CSuppGlobalClass. The TypeLibType flags
    /// match those on _CSuppGlobal, the interface it stands for (Mono calls a coclass interface's
    /// members through the first interface it inherits).
    /// </summary>
    [ComImport()]
    [CoClass(typeof(CSuppGlobalClass))]
    [TypeLibType(4304)]
    [Guid("176666F3-CE13-4D47-B468-8A05C0F18897")]
    public interface CSuppGlobal : _CSuppGlobal
    {
    }
}
