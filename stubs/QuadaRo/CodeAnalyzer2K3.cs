// Stand-in for the VS 2003 edition's code analyzer components (MeldeZa.CCodeAnalyzerClass, MeldeZa.CGrammarClass),
// which can't be had; ComStandIns (stubs/ole32) creates them for `new CCodeAnalyzerClass()` and `new CGrammarClass()`.
// Each hands its calls on to CodeSMART 10's stand-in (CodeAnalyzer, Grammar): the same results window and parse
// tree, under the 2K3 interfaces. The 2K3 analyzer is handed no marker engines, so its rows are listed, not marked.
using System.Runtime.InteropServices;
using EnvDTE;

namespace QuadaRoStandIn
{
    [Guid("7B363EBD-8B4F-491E-8EBC-8C7E039C6DF2"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CodeAnalyzer2K3 : MeldeZa._CCodeAnalyzer, MeldeZa.__CCodeAnalyzer_Event
    {
        private readonly CodeAnalyzer analyzer = new CodeAnalyzer();

        public event MeldeZa.__CCodeAnalyzer_MenuPopupAskedEventHandler MenuPopupAsked;
        public event MeldeZa.__CCodeAnalyzer_OperationAskedEventHandler OperationAsked;
        public event MeldeZa.__CCodeAnalyzer_BrowseInCodeAskedEventHandler BrowseInCodeAsked;

        public CodeAnalyzer2K3()
        {
            ((QuadaRo.__CCodeAnalyzer_Event)analyzer).MenuPopupAsked += (x, y, docked, groupBox, rows, selected, refresh, hit) => MenuPopupAsked?.Invoke(x, y, docked, groupBox, rows, selected, refresh, hit);
            ((QuadaRo.__CCodeAnalyzer_Event)analyzer).OperationAsked += (command, data) => OperationAsked?.Invoke(command, data);
            ((QuadaRo.__CCodeAnalyzer_Event)analyzer).BrowseInCodeAsked += (item, line, col) => BrowseInCodeAsked?.Invoke(item, line, col);
        }

        public void Init(DTE DTEObject, AddIn AddInObject, SolvaRen.CAppSettings AppSettingsObject_HKCU, SolvaRen.CAppSettings AppSettingsObject_HKLM, DAO.Workspace WorkspaceObject, DAO.Database dbTeam, bool EmptyGrid)
        {
            SyvoRix.CodeSMART10.MarkerServer.Engine none = null;
            analyzer.Init((EnvDTE80.DTE2)DTEObject, AddInObject, null, null, WorkspaceObject, dbTeam, EmptyGrid, ref none, ref none, ref none, ref none, ref none);
        }

        public void ProblemFound(int CategoryKind, CodeElement oCodeElement, int Kind, string sName, int iLine, int iCol, string sAdditionalInfo)
        {
            analyzer.ProblemFound(CategoryKind, oCodeElement, Kind, sName, iLine, iCol, iLine, iCol, sAdditionalInfo);
        }

        public void Shutdown() => analyzer.Shutdown();
        public void MarkAllInActiveTextDocument() => analyzer.MarkAllInActiveTextDocument();
        public void MarkAllInTextDocument(ref TextDocument tdX) => analyzer.MarkAllInTextDocument(ref tdX);
        public bool IsVisible() => analyzer.IsVisible();
        public Window WindowObject() => analyzer.WindowObject();
        public void ExecuteCommand(short CommandID) => analyzer.ExecuteCommand(CommandID);
        public bool GetOption() => analyzer.GetOption();
        public void ShowResults() => analyzer.ShowResults();
        public void PrepareOperation(short CommandID) => analyzer.PrepareOperation(CommandID);
        public void FinishOperation(short CommandID) => analyzer.FinishOperation(CommandID);
        public void ShowOptionsDialog() => analyzer.ShowOptionsDialog();
    }

    [Guid("12CDA2D9-D7D8-4E69-8820-3D81398A99DC"), ClassInterface(ClassInterfaceType.None)]
    public sealed class Grammar2K3 : MeldeZa._CGrammar
    {
        private readonly Grammar grammar = new Grammar();

        public void Init() => grammar.Init();
        public void Shutdown() => grammar.Shutdown();
        public int SetGrammar(string sLanguage) => grammar.SetGrammar(sLanguage);
        public int Parse(CodeElement ceX) => grammar.Parse(ceX);
        public int GetParent(int iNode) => grammar.GetParent(iNode);
        public int GetGrandParent(int iNode) => grammar.GetGrandParent(iNode);
        public string GetValue(int iNode) => grammar.GetValue(iNode);
        public int GetChild(int iNode, int iChildIndex) => grammar.GetChild(iNode, iChildIndex);
        public int GetNumChildren(int iNode) => grammar.GetNumChildren(iNode);
        public int GetSymbolID(string SymbolName) => grammar.GetSymbolID(SymbolName);
        public int GetNodeSymbolID(int iNode) => grammar.GetNodeSymbolID(iNode);
        public int GetNodeIndex(int iNode) => grammar.GetNodeIndex(iNode);
        public string GetSymbolName(int iNode) => grammar.GetSymbolName(iNode);
        public int GetLine(int iNode) => grammar.GetLine(iNode);
        public int GetCol(int iNode) => grammar.GetCol(iNode);
        public int GetEndLine(int iNode) => grammar.GetEndLine(iNode);
        public int GetPrevSibling(int iNode) => grammar.GetPrevSibling(iNode);
        public int GetNextSibling(int iNode) => grammar.GetNextSibling(iNode);
        public int StartSearch(string ClauseName) => grammar.StartSearch(ClauseName);
        public int FindNext(int iNode) => grammar.FindNext(iNode);
    }
}
