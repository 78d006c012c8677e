/*
 * Declares two COM components so that callers can write new CCodeAnalyzerClass() or new
 * CGrammarClass() and then call through interfaces: the results-window analyzer and the grammar
 * parser. Each component has three parts. A default interface (_CCodeAnalyzer, _CGrammar) fixes
 * the vtable slots by the order of its members. A coclass interface (CCodeAnalyzer, CGrammar) lets
 * new on the interface create the class through its CoClass attribute. A ComImport class has
 * extern InternalCall members that the runtime routes into the created COM object. The analyzer
 * alone also carries the three events of __CCodeAnalyzer_Event from CodeAnalyzerEvents.cs.
 */
namespace LordaRex
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using EnvDTE;
    using Engine = SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine;

    /// <summary>
    /// The VS 2005/2008 edition's code analyzer components, which the add-in creates (new CCodeAnalyzerClass(),
    /// new CGrammarClass()): the results window and the grammar parser. Only their event interfaces are in the
    /// files, so these declarations are written from the callers, with the members they call, and their GUIDs are
    /// new. Creating one makes the component through COM; Mono calls its members because they are marked
    /// InternalCall. By-ref parameters carry no In/Out marks, which Mono would hand on empty.
    /// </summary>
    [ComImport, Guid("EAF05221-8079-4B15-96E6-A910E8656875"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CCodeAnalyzer
    {
        /// <summary>
        /// _CCodeAnalyzer has no InterfaceType, so it is dual, and Init takes the first slot after
        /// IDispatch's seven; the component finds each member by position, so members here keep
        /// this order. The five Engine markers go by ref, so the component gets each caller
        /// variable's address and may store a different engine into it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Init(DTE DTEObject, AddIn AddInObject, CyvaTor.CAppSettings AppSettingsObject_HKCU, CyvaTor.CAppSettings AppSettingsObject_HKLM, DAO.Workspace WorkspaceObject, DAO.Database dbTeam, bool EmptyGrid,
            ref Engine markerCodeComplexity, ref Engine markerCodingStandards, ref Engine markerDeadCode, ref Engine markerPotentialProblems, ref Engine markerSpeedOptimization);
        /// <summary>
        /// The five bools go by ref, so the component may write back into them. Their order starts
        /// with dead code, but Init's engines start with code complexity, so callers must match
        /// each list by its own position.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetHighlightSettings(ref bool bMarkersDeadCode, ref bool bMarkersCodeComplexity, ref bool bMarkersCodeOptimization, ref bool bMarkersCodingStandards, ref bool bMarkersPotentialProblems);
        /// <summary>
        /// The TextDocument goes by ref, as in MarkAllInTextDocument, so C# callers must pass an
        /// assignable variable, not a property or an expression.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ClearMarkers(ref TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Shutdown();
        /// <summary>
        /// This member takes no document, so the component decides which one is active;
        /// MarkAllInTextDocument below names the document itself.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MarkAllInActiveTextDocument();
        [MethodImpl(MethodImplOptions.InternalCall)]
        void MarkAllInTextDocument(ref TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ProblemFound(int CategoryKind, CodeElement oCodeElement, int Kind, string sName, int iLine, int iCol, int iEndLine, int iEndCol, string sAdditionalInfo);
        [MethodImpl(MethodImplOptions.InternalCall)]
        Window WindowObject();
        /// <summary>
        /// CommandID is a 16-bit short here and in PrepareOperation and FinishOperation, so an int
        /// caller must cast, and values beyond -32768..32767 do not fit.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ExecuteCommand(short CommandID);
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool GetOption();
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShowOptionsDialog();
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShowResults();
        [MethodImpl(MethodImplOptions.InternalCall)]
        void PrepareOperation(short CommandID);
        [MethodImpl(MethodImplOptions.InternalCall)]
        void FinishOperation(short CommandID);
    }

    /// <summary>
    /// Deriving from both the default and the event interface gives one variable the methods and
    /// the three events; CoClass makes new CCodeAnalyzer() create CCodeAnalyzerClass.
    /// </summary>
    [ComImport, Guid("B5648745-9CC0-432C-B930-423705E8E586"), CoClass(typeof(CCodeAnalyzerClass))]
    public interface CCodeAnalyzer : _CCodeAnalyzer, __CCodeAnalyzer_Event
    {
    }

    /// <summary>
    /// ClassInterfaceType.None generates no class interface, so the object is reached only through
    /// the interfaces listed. The 14 extern methods repeat _CCodeAnalyzer's 14 one for one, in
    /// order and signature.
    /// </summary>
    [ComImport, Guid("0F8D3AC3-3AFD-4160-8658-CBCEEC3CC3B4"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CCodeAnalyzerClass : _CCodeAnalyzer, CCodeAnalyzer, __CCodeAnalyzer_Event
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Init(DTE DTEObject, AddIn AddInObject, CyvaTor.CAppSettings AppSettingsObject_HKCU, CyvaTor.CAppSettings AppSettingsObject_HKLM, DAO.Workspace WorkspaceObject, DAO.Database dbTeam, bool EmptyGrid,
            ref Engine markerCodeComplexity, ref Engine markerCodingStandards, ref Engine markerDeadCode, ref Engine markerPotentialProblems, ref Engine markerSpeedOptimization);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ResetHighlightSettings(ref bool bMarkersDeadCode, ref bool bMarkersCodeComplexity, ref bool bMarkersCodeOptimization, ref bool bMarkersCodingStandards, ref bool bMarkersPotentialProblems);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ClearMarkers(ref TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void MarkAllInActiveTextDocument();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void MarkAllInTextDocument(ref TextDocument tdX);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ProblemFound(int CategoryKind, CodeElement oCodeElement, int Kind, string sName, int iLine, int iCol, int iEndLine, int iEndCol, string sAdditionalInfo);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern Window WindowObject();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ExecuteCommand(short CommandID);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool GetOption();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ShowOptionsDialog();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void ShowResults();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void PrepareOperation(short CommandID);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void FinishOperation(short CommandID);
        /// <summary>
        /// These extern events implement __CCodeAnalyzer_Event, so this class keeps no handler
        /// fields of its own.
        /// </summary>
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeAnalyzer_MenuPopupAskedEventHandler MenuPopupAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeAnalyzer_OperationAskedEventHandler OperationAsked;
        [method: MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern event __CCodeAnalyzer_BrowseInCodeAskedEventHandler BrowseInCodeAsked;
    }

    /// <summary>
    /// The grammar parser: it parses a code element's code into a tree of numbered nodes named by the
    /// grammar's symbols, which the engines walk and search.
    /// </summary>
    [ComImport, Guid("49EBF2F4-B755-4B0F-98B1-CA48100C54BF"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CGrammar
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Init();
        [MethodImpl(MethodImplOptions.InternalCall)]
        void Shutdown();
        /// <summary>
        /// By default the string crosses as a BSTR, and the int result comes back to the caller
        /// unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        int SetGrammar(string sLanguage);
        /// <summary>
        /// The members below take and return int node numbers, the type Parse returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        int Parse(CodeElement ceX);
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetParent(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetGrandParent(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        string GetValue(int iNode);
        /// <summary>
        /// A node's children are walked by asking GetNumChildren for the count, then calling
        /// GetChild for each index; the component decides whether the index starts at 0 or 1.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetChild(int iNode, int iChildIndex);
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetNumChildren(int iNode);
        /// <summary>
        /// GetSymbolID and GetNodeSymbolID both give ints, so a node's symbol can be compared as a
        /// number instead of a string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetSymbolID(string SymbolName);
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetNodeSymbolID(int iNode);
        /// <summary>
        /// The argument is named iNode, as in the node methods, not a symbol ID.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        string GetSymbolName(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetLine(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetCol(int iNode);
        /// <summary>
        /// In the vtable, GetEndCol comes before GetEndLine, the reverse of ProblemFound's end
        /// pair; swapping them here would swap the values callers get.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetEndCol(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetEndLine(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetPrevSibling(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        int GetNextSibling(int iNode);
        /// <summary>
        /// FindNext takes an int search ID, the type StartSearch returns, and gives back an int,
        /// the type of node numbers.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        int StartSearch(string ClauseName);
        [MethodImpl(MethodImplOptions.InternalCall)]
        int FindNext(int iSearchID);
    }

    /// <summary>
    /// CGrammar has no event interface, unlike CCodeAnalyzer, so it exposes only the methods.
    /// </summary>
    [ComImport, Guid("6323E057-D8F5-4B26-872E-581D306F8B53"), CoClass(typeof(CGrammarClass))]
    public interface CGrammar : _CGrammar
    {
    }

    /// <summary>
    /// The 20 extern methods mirror _CGrammar's 20 in order and signature.
    /// </summary>
    [ComImport, Guid("36BD454B-72F5-478D-92E3-81F3D457FC5B"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CGrammarClass : _CGrammar, CGrammar
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Init();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Shutdown();
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int SetGrammar(string sLanguage);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int Parse(CodeElement ceX);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetParent(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetGrandParent(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern string GetValue(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetChild(int iNode, int iChildIndex);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetNumChildren(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetSymbolID(string SymbolName);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetNodeSymbolID(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern string GetSymbolName(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetLine(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetCol(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetEndCol(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetEndLine(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetPrevSibling(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int GetNextSibling(int iNode);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int StartSearch(string ClauseName);
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int FindNext(int iSearchID);
    }
}
