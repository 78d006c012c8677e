/*
 * Declares managed views of COM types so .NET code can reach a COM server through runtime-callable
 * wrappers. None of these members has a managed body; each call is forwarded to the COM object.
 * Arguments are converted as their MarshalAs attributes say: strings as BSTR, objects as interface
 * or IDispatch pointers. For ref parameters, whatever the server writes is copied back into the
 * caller's variable. The two imported interfaces take a text document and a line number and return
 * code elements or member strings, while each coclass wrapper is created with new, which asks COM
 * for the object by the class GUID.
 */
namespace CyvaTor {
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// ComImport means the runtime supplies no implementation: casting a COM object to this
    /// interface makes the runtime query it for the GUID below, and the cast throws
    /// InvalidCastException if the object does not support that GUID. With no
    /// InterfaceTypeAttribute the interface is treated as dual, so calls bind through the vtable in
    /// declaration order. Reordering, inserting or removing members here sends calls to the wrong
    /// server slot. FHidden only hides the type from type-library browsers.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.GuidAttribute("C61D138B-C607-4ACB-B864-02314D29FD2C")]
    public interface CCodeEngine___v4 {
        
        /// <summary>
        /// oData is marshaled as IDispatch, so any object passed must be exposable through
        /// IDispatch. The other four arguments go across as typed interface pointers.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        void Init([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.DTE oDTE, [In, MarshalAs(UnmanagedType.Interface)] EnvDTE.AddIn oAddin, [In, MarshalAs(UnmanagedType.Interface)] CAppSettings oAppHKCU, [In, MarshalAs(UnmanagedType.Interface)] CAppSettings oAppHKLM, [In, MarshalAs(UnmanagedType.IDispatch)] object oData);
        
        /// <summary>
        /// Takes no arguments and returns nothing; any failure reported by the server surfaces as a
        /// COMException rather than a return value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        void Shutdown();
        
        /// <summary>
        /// Returns an interface pointer; a null pointer from the server arrives as a null
        /// reference, so callers must check before use.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.CodeElement GetCodeElementFromLine([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX, [In] int iLine);
        
        /// <summary>
        /// Returns its four results through in/out BSTR references rather than a return value. C#
        /// requires each variable to be assigned before the call. The marshaler sends the current
        /// strings in and replaces each variable with whatever string the server writes back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809353)]
        void GetMemberInformation([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX, [In] int iLine, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberScope, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberType, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberReturnType);
        
        /// <summary>
        /// depth is a 16-bit in/out value: the caller's variable may hold a different number after
        /// the call, and wider integers must be narrowed to short before being passed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809354)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.CodeElement GetCodeElementFromLineAndType([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX, [In] int iLine, [In, Out] ref short depth);
        
        /// <summary>
        /// A parameterless notification; it exchanges no data with the server.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809355)]
        void OptionsChanged();
        
        /// <summary>
        /// Takes the same document-and-line pair as GetCodeElementFromLine but returns the
        /// library's own CCodeEl interface instead of an EnvDTE.CodeElement.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809359)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CCodeEl GetElementObjectFromLine([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX, [In] int iLine);
        
        /// <summary>
        /// Takes a Document rather than a TextDocument. Language is in/out, so the string passed in
        /// may be replaced by the server's value when the call returns.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809370)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CCodeEls GetCodeElementCollection([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document docX, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Language);
        
        /// <summary>
        /// Refresh, Clear and ClearAll work on the server's own state; none of them returns a
        /// value, so their effect is seen only through later calls.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809371)]
        void Refresh([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document oDocument);

        /// <summary>
        /// The getter and setter share one dispatch ID, as a COM property get and put pair do, but
        /// each occupies its own vtable slot in the order get then set.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027100)]
        bool Suspended {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1745027100)]
            get;
            // The In attribute on the setter's value marks it as input only; nothing is copied
            // back.
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1745027100)]
            [param: In]
            set;
        }

        /// <summary>
        /// Takes one document, while ClearAll below takes none.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809383)]
        void Clear([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document oDocument);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809384)]
        void ClearAll();
    }

    /// <summary>
    /// Declares the same members with the same dispatch IDs as CCodeEngine___v4 but under a
    /// different GUID. A wrapper typed as one interface does not cast to the other unless the
    /// server answers both GUIDs. Because binding is by vtable order, this declaration has to match
    /// its own server interface, whatever the other one does.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [System.Runtime.InteropServices.GuidAttribute("FCC0BDC5-5E14-467F-B703-E478CA09AB4C")]
    public interface CCodeEngine___v5 {
        
        /// <summary>
        /// Identical in signature to the Init above; oData again crosses as IDispatch.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        void Init([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.DTE oDTE, [In, MarshalAs(UnmanagedType.Interface)] EnvDTE.AddIn oAddin, [In, MarshalAs(UnmanagedType.Interface)] CAppSettings oAppHKCU, [In, MarshalAs(UnmanagedType.Interface)] CAppSettings oAppHKLM, [In, MarshalAs(UnmanagedType.IDispatch)] object oData);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        void Shutdown();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.CodeElement GetCodeElementFromLine([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX, [In] int iLine);
        
        /// <summary>
        /// Same in/out BSTR contract as the earlier GetMemberInformation: all four variables must
        /// be assigned first and may be replaced on return.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809353)]
        void GetMemberInformation([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX, [In] int iLine, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberName, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberScope, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberType, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string MemberReturnType);
        
        /// <summary>
        /// depth is again an in/out short, so the caller's variable can change.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809354)]
        [return: MarshalAs(UnmanagedType.Interface)]
        EnvDTE.CodeElement GetCodeElementFromLineAndType([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX, [In] int iLine, [In, Out] ref short depth);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809355)]
        void OptionsChanged();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809359)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CCodeEl GetElementObjectFromLine([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.TextDocument tdX, [In] int iLine);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809370)]
        [return: MarshalAs(UnmanagedType.Interface)]
        CCodeEls GetCodeElementCollection([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document docX, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Language);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809371)]
        void Refresh([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document oDocument);

        /// <summary>
        /// Shares one dispatch ID across get and set, the same as the Suspended property above.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(1745027100)]
        bool Suspended {
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1745027100)]
            get;
            [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
            [System.Runtime.InteropServices.DispIdAttribute(1745027100)]
            [param: In]
            set;
        }

        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809383)]
        void Clear([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document oDocument);
        
        /// <summary>
        /// Parameterless; any server failure surfaces as a COMException.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809384)]
        void ClearAll();
    }

    /// <summary>
    /// The GuidAttribute ties this enum to its type-library entry. Values cross COM as 32-bit
    /// integers, so renumbering a member changes what the server receives. The values rise in
    /// declaration order, 110 &lt; 115 &lt; 120 &lt; 130 &lt; 140, so ordering comparisons between
    /// members follow the order listed here.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("EB3895E2-268E-459F-A1D1-CCA8D17B6964")]
    public enum CEFP_MaxDepth {
        
        /// <summary>
        /// The gaps between values are part of the shared contract; only these exact numbers match
        /// the members declared here.
        /// </summary>
        depthNamespaces = 110,
        
        depthClasses = 115,
        
        depthTypes = 120,
        
        depthMethods = 130,
        
        depthFields = 140,
    }
    
    /// <summary>
    ///CCodeWndHandlerClass Coclass Wrapper Class</summary>
    [System.Runtime.InteropServices.ComSourceInterfacesAttribute("CyvaTor.__CCodeWndHandler\0\0")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.GuidAttribute("3125943D-A218-446D-947F-33A8EB552653")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public partial class CCodeWndHandlerClass : _CCodeWndHandler, CCodeWndHandler, __CCodeWndHandler_Event {
        
        /// <summary>
        /// ComSourceInterfaces names the event source interface in a string whose two trailing null
        /// characters end the list. The runtime uses it to connect handlers added through
        /// __CCodeWndHandler_Event to the server's connection point. oDTE is passed by ref, so the
        /// server may replace the caller's reference.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        public virtual extern void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE oDTE);
        
        /// <summary>
        /// Takes no arguments; any failure surfaces as a COMException.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        public virtual extern void Shutdown();
    }
    
    /// <summary>
    ///CDlgOpenHelpClass Coclass Wrapper Class</summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.GuidAttribute("609E4FA5-3EB1-4F8E-AE86-CB334A0D61D1")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class CDlgOpenHelpClass : _CDlgOpenHelp, CDlgOpenHelp {
        
        /// <summary>
        /// ClassInterfaceType.None means no class interface is generated, so clients reach ShowHelp
        /// through the implemented interfaces. new creates the object by the class GUID, and the
        /// call throws if that class is not registered.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        public virtual extern void ShowHelp();
    }
    
    /// <summary>
    ///CDlgSaveAsClass Coclass Wrapper Class</summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.GuidAttribute("944D5CA3-3AB4-47A2-AB3E-11014A3AA9A8")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class CDlgSaveAsClass : _CDlgSaveAs, CDlgSaveAs {
        
        /// <summary>
        /// Built like CDlgOpenHelpClass: created by GUID, with no generated class interface, and it
        /// exposes a single parameterless method.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809357)]
        public virtual extern void ShowSave();
    }
    
    /// <summary>
    ///CDTESupportClass Coclass Wrapper Class</summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FAppObject | System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate | System.Runtime.InteropServices.TypeLibTypeFlags.FPreDeclId)]
    [System.Runtime.InteropServices.GuidAttribute("D3D3E985-F73B-4CE2-B0AB-46B05B253AFB")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class CDTESupportClass : _CDTESupport, CDTESupport {
        
        /// <summary>
        /// FAppObject and FPreDeclId mark the class in its type library as an application object
        /// with a predeclared instance; managed code still creates it with new. On COM import types
        /// C# lets callers drop ref and skip the optional arguments. For example, IsProjLangOK(ref
        /// p) sends DocLanguage = dlVBOrCsharpOrCpp and ShowMsgBox = false. The bool return crosses
        /// as VARIANT_BOOL.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        public virtual extern bool IsProjLangOK([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Project oProject, [Optional, In, Out, DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp)] ref EDocLanguage DocLanguage, [In, Out, Optional, DefaultParameterValue(false)] ref bool ShowMsgBox);
        
        /// <summary>
        /// oDocument has no In or Out attributes, but as a ref interface parameter it is still
        /// marshaled in both directions. The optional defaults match IsProjLangOK.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        public virtual extern bool IsDocLangOK([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document oDocument, [Optional, In, Out, DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp)] ref EDocLanguage DocLanguage, [In, Out, Optional, DefaultParameterValue(false)] ref bool ShowMsgBox);
        
        /// <summary>
        /// Unlike IsDocLangOK, docX is passed by value, so the caller's document reference cannot
        /// be replaced. The result comes back as a BSTR converted to a managed string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809346)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string DocumentLanguage([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document docX, [Optional, In, Out, DefaultParameterValue(EDocLanguage.dlVBOrCsharpOrCpp)] ref EDocLanguage DocLanguage, [In, Out, Optional, DefaultParameterValue(false)] ref bool ShowMsgBox);
        
        /// <summary>
        /// The document is passed by ref and may be replaced by the server. The result is a BSTR.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string LangLineCommentPrefix([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.Document oDocument);
        
        /// <summary>
        /// Returns EFileType as its underlying integer, so a value the enum does not declare is
        /// passed through unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809348)]
        public virtual extern EFileType FileType([In, MarshalAs(UnmanagedType.Interface)] EnvDTE.Document doc);
        
        /// <summary>
        /// Both the document and the edit point are in/out, so after the call the caller's
        /// variables hold whatever references the server returned.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        public virtual extern MemberInfo GetMemberInfo([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX, [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.EditPoint epX);
        
        /// <summary>
        /// GetCurrentMemberInfo and GetCurrentClassInfo take only the DTE, by ref, unlike
        /// GetMemberInfo and GetClassInfo, which take a document and edit point.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809350)]
        public virtual extern MemberInfo GetCurrentMemberInfo([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE dteX);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809351)]
        public virtual extern ClassInfo GetCurrentClassInfo([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE dteX);
        
        /// <summary>
        /// Same in/out contract as GetMemberInfo: tdX and epX may both be replaced on return.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809352)]
        public virtual extern ClassInfo GetClassInfo([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.TextDocument tdX, [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.EditPoint epX);
        
        /// <summary>
        /// Scope is passed by value as a plain int, so any integer reaches the server unchecked,
        /// while dteX is in/out.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809353)]
        public virtual extern int MemberCount([In] int Scope, [In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE dteX);
    }
    
    /// <summary>
    ///CEnvStatusBarClass Coclass Wrapper Class</summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.GuidAttribute("EBE5D26A-E94F-46D1-9B9E-711ECC8ED76D")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class CEnvStatusBarClass : _CEnvStatusBar, CEnvStatusBar {
        
        /// <summary>
        /// All three parameters are ref; Max and Label are optional. A caller may write Init(dte),
        /// and Max then defaults to 0. Because Label is marshaled as BSTR, its string is copied in
        /// both directions.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809344)]
        public virtual extern void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, [Optional, DefaultParameterValue(0)] ref int Max, [Optional, DefaultParameterValue(""), MarshalAs(UnmanagedType.BStr)] ref string Label);
        
        /// <summary>
        /// InitSimple takes only the DTE, as an in/out reference.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809345)]
        public virtual extern void InitSimple([In, Out, MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject);
        
        /// <summary>
        /// Step and Label are both in/out, so the server may change either of the caller's
        /// variables.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809346)]
        public virtual extern void Increment([In, Out] ref int Step, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Label);
        
        /// <summary>
        /// Step has no In or Out attributes, yet as a ref int it is still copied both ways.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809347)]
        public virtual extern void IncrementOnly(ref int Step);
        
        /// <summary>
        /// Text crosses as a BSTR by ref, so the caller's string may be replaced on return.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809348)]
        public virtual extern void SetText([MarshalAs(UnmanagedType.BStr)] ref string Text);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        public virtual extern void Clear();
    }
    
    /// <summary>
    ///CEnvironmentClass Coclass Wrapper Class</summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.GuidAttribute("2FDBF7D8-B17A-4CED-A52D-C5D71CD564BD")]
    [System.Runtime.InteropServices.ComImportAttribute()]
    public class CEnvironmentClass : _CEnvironment, CEnvironment {
        
        /// <summary>
        /// CEnvironmentClass is created by GUID like the other wrappers. The bool result crosses as
        /// VARIANT_BOOL and is converted to a managed bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809348)]
        public virtual extern bool GetOSVersion();
        
        /// <summary>
        /// The result is a BSTR converted to a managed string; no arguments are sent.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809349)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string OS();
        
        /// <summary>
        /// Parameterless, with a VARIANT_BOOL result like GetOSVersion.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809350)]
        public virtual extern bool IsWin64Architecture();
        
        /// <summary>
        /// Returns an int, not a bool, so the range of values is set by the server; this
        /// declaration does not limit it to 0 and 1.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [System.Runtime.InteropServices.DispIdAttribute(1610809351)]
        public virtual extern int IsAdministrator();
    }
}
