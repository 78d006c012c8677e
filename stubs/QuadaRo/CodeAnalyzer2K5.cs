// Stand-in for the VS 2005/2008 edition's code analyzer components (LordaRex.CCodeAnalyzerClass,
// LordaRex.CGrammarClass), which can't be had; ComStandIns (stubs/ole32) creates them for `new CCodeAnalyzerClass()`
// and `new CGrammarClass()`. Each hands its calls on to CodeSMART 10's stand-in (CodeAnalyzer, Grammar): the same
// results window and parse tree, under the 2K5 interfaces. The rows of a document are marked through the 2K5 marker
// engines that the add-in hands in.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using EnvDTE;
using Engine = SyvoRix.CodeSMART2008_2K5.MarkerServer.Engine;

namespace QuadaRoStandIn
{
    [Guid("0F8D3AC3-3AFD-4160-8658-CBCEEC3CC3B4"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CodeAnalyzer2K5 : LordaRex._CCodeAnalyzer, LordaRex.__CCodeAnalyzer_Event
    {
        private const short Clear = 5;
        private readonly CodeAnalyzer analyzer = new CodeAnalyzer();
        private readonly List<(int Category, string File, int Line, int Col, int EndLine, int EndCol)> rows = new List<(int, string, int, int, int, int)>();
        private DTE dte;
        private Engine[] markers;
        private bool[] highlight = { true, true, true, true, true, true };

        public event LordaRex.__CCodeAnalyzer_MenuPopupAskedEventHandler MenuPopupAsked;
        public event LordaRex.__CCodeAnalyzer_OperationAskedEventHandler OperationAsked;
        public event LordaRex.__CCodeAnalyzer_BrowseInCodeAskedEventHandler BrowseInCodeAsked;

        public CodeAnalyzer2K5()
        {
            ((QuadaRo.__CCodeAnalyzer_Event)analyzer).MenuPopupAsked += (x, y, docked, groupBox, count, selected, refresh, hit) => MenuPopupAsked?.Invoke(x, y, docked, groupBox, count, selected, refresh, hit);
            ((QuadaRo.__CCodeAnalyzer_Event)analyzer).OperationAsked += (command, data) => OperationAsked?.Invoke(command, data);
            ((QuadaRo.__CCodeAnalyzer_Event)analyzer).BrowseInCodeAsked += (item, line, col) => BrowseInCodeAsked?.Invoke(item, line, col);
        }

        public void Init(DTE DTEObject, AddIn AddInObject, CyvaTor.CAppSettings AppSettingsObject_HKCU, CyvaTor.CAppSettings AppSettingsObject_HKLM, DAO.Workspace WorkspaceObject, DAO.Database dbTeam, bool EmptyGrid,
            ref Engine markerCodeComplexity, ref Engine markerCodingStandards, ref Engine markerDeadCode, ref Engine markerPotentialProblems, ref Engine markerSpeedOptimization)
        {
            dte = DTEObject;
            markers = new[] { null, markerDeadCode, markerCodeComplexity, markerCodingStandards, markerSpeedOptimization, markerPotentialProblems };
            SyvoRix.CodeSMART10.MarkerServer.Engine none = null;
            analyzer.Init((EnvDTE80.DTE2)DTEObject, AddInObject, null, null, WorkspaceObject, dbTeam, EmptyGrid, ref none, ref none, ref none, ref none, ref none);
        }

        public void ResetHighlightSettings(ref bool bMarkersDeadCode, ref bool bMarkersCodeComplexity, ref bool bMarkersCodeOptimization, ref bool bMarkersCodingStandards, ref bool bMarkersPotentialProblems)
        {
            highlight = new[] { false, bMarkersDeadCode, bMarkersCodeComplexity, bMarkersCodingStandards, bMarkersCodeOptimization, bMarkersPotentialProblems };
        }

        public void ClearMarkers(ref TextDocument tdX)
        {
            foreach (Engine engine in markers)
                engine?.ClearMarkers(tdX);
        }

        public void MarkAllInActiveTextDocument()
        {
            TextDocument document = (TextDocument)dte.ActiveDocument.Object("TextDocument");
            MarkAllInTextDocument(ref document);
        }

        public void MarkAllInTextDocument(ref TextDocument tdX)
        {
            foreach (var row in rows)
            {
                if (highlight[row.Category] && markers[row.Category] != null && string.Equals(row.File, tdX.Parent.FullName, StringComparison.OrdinalIgnoreCase))
                    markers[row.Category].Mark(tdX, row.Line, row.Col, row.EndLine, row.EndCol);
            }
        }

        public void ProblemFound(int CategoryKind, CodeElement oCodeElement, int Kind, string sName, int iLine, int iCol, int iEndLine, int iEndCol, string sAdditionalInfo)
        {
            analyzer.ProblemFound(CategoryKind, oCodeElement, Kind, sName, iLine, iCol, iEndLine, iEndCol, sAdditionalInfo);
            string file;
            try
            {
                file = oCodeElement.ProjectItem.get_FileNames(1);
            }
            catch (Exception)
            {
                file = "";
            }
            rows.Add((CategoryKind >= 0 && CategoryKind < highlight.Length ? CategoryKind : 0, file, iLine, iCol, iEndLine, iEndCol));
        }

        public void ExecuteCommand(short CommandID)
        {
            if (CommandID == Clear)
            {
                foreach (Document document in dte.Documents)
                {
                    TextDocument text = (TextDocument)document.Object("TextDocument");
                    ClearMarkers(ref text);
                }
                rows.Clear();
            }
            analyzer.ExecuteCommand(CommandID);
        }

        public void PrepareOperation(short CommandID)
        {
            rows.Clear();
            analyzer.PrepareOperation(CommandID);
        }

        public void Shutdown() => analyzer.Shutdown();
        public Window WindowObject() => analyzer.WindowObject();
        public bool GetOption() => analyzer.GetOption();
        public void ShowOptionsDialog() => analyzer.ShowOptionsDialog();
        public void ShowResults() => analyzer.ShowResults();
        public void FinishOperation(short CommandID) => analyzer.FinishOperation(CommandID);
    }

    [Guid("36BD454B-72F5-478D-92E3-81F3D457FC5B"), ClassInterface(ClassInterfaceType.None)]
    public sealed class Grammar2K5 : LordaRex._CGrammar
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
        public string GetSymbolName(int iNode) => grammar.GetSymbolName(iNode);
        public int GetLine(int iNode) => grammar.GetLine(iNode);
        public int GetCol(int iNode) => grammar.GetCol(iNode);
        public int GetEndCol(int iNode) => grammar.GetEndCol(iNode);
        public int GetEndLine(int iNode) => grammar.GetEndLine(iNode);
        public int GetPrevSibling(int iNode) => grammar.GetPrevSibling(iNode);
        public int GetNextSibling(int iNode) => grammar.GetNextSibling(iNode);
        public int StartSearch(string ClauseName) => grammar.StartSearch(ClauseName);
        public int FindNext(int iSearchID) => grammar.FindNext(iSearchID);
    }
}
