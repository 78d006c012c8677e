// Stand-in for the code analyzer results COM component (QuadaRo.CCodeAnalyzerClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `new CCodeAnalyzer()`. Its tool window "Code Analyzer Problems" holds a
// list with one row for each problem the add-in reports (category, kind, name, file, line, information), whose right
// click asks for the result pane's menu (MenuPopupAsked, with the hit column's tag); a new
// operation empties it, Clear empties it and the markers, BrowseInCode asks the add-in to go to the selected (else
// the first) row, and the marker engines it is handed mark the rows of a document by category. It has no options
// dialog (GetOption answers as its OK would, keeping the saved options); the grid's own commands (sorting, fields,
// grouping, files, printing) are the shared ResultGrid's (stubs/ResultPane), a loaded row finding its file by name.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using EnvDTE;
using QuadaRo;
using ResultPaneStandIn;
using Engine = SyvoRix.CodeSMART10.MarkerServer.Engine;

namespace QuadaRoStandIn
{
    [Guid("850C00CC-6797-45CD-B694-61842C7E18B8"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CodeAnalyzer : _CCodeAnalyzer, __CCodeAnalyzer_Event
    {
        private const short BrowseInCode = 1, NewSearch = 3, Refresh = 4, Clear = 5, Hide = 13;
        private static readonly string[] Categories = { "Others", "Dead Code", "Code Complexity", "Coding Standards", "Speed Optimization", "Potential Problems" };

        private sealed class Row
        {
            public int Category, Line, Col, EndLine, EndCol;
            public string File;
            public ProjectItem Item;
        }

        private EnvDTE80.DTE2 dte;
        private Window window;
        private ListView grid;
        private ResultGrid results;
        private Engine[] markers;
        private bool[] highlight = { true, true, true, true, true, true };

        public event __CCodeAnalyzer_MenuPopupAskedEventHandler MenuPopupAsked;
        public event __CCodeAnalyzer_OperationAskedEventHandler OperationAsked;
        public event __CCodeAnalyzer_BrowseInCodeAskedEventHandler BrowseInCodeAsked;

        public void Init(EnvDTE80.DTE2 DTEObject, AddIn AddInObject, DraraRen.CAppSettings AppSettingsObject_HKCU, DraraRen.CAppSettings AppSettingsObject_HKLM, DAO.Workspace WorkspaceObject, DAO.Database dbTeam, bool EmptyGrid,
            ref Engine markerCodeComplexity, ref Engine markerCodingStandards, ref Engine markerDeadCode, ref Engine markerPotentialProblems, ref Engine markerSpeedOptimization)
        {
            dte = DTEObject;
            markers = new[] { null, markerDeadCode, markerCodeComplexity, markerCodingStandards, markerSpeedOptimization, markerPotentialProblems };
            object control = null;
            window = ((EnvDTE80.Windows2)dte.Windows).CreateToolWindow2(AddInObject, typeof(ResultsGrid).Assembly.Location, typeof(ResultsGrid).FullName, "Code Analyzer Problems", "{2175283A-1FEA-4039-AD33-97424E3E5F06}", ref control);
            grid = ((ResultsGrid)control).Grid;
            results = ((ResultsGrid)control).Results;
            results.RowOf = LoadedRow;
            // A right click asks for the result pane's menu, whose commands then reach the add-in.
            grid.MouseUp += (sender, e) =>
            {
                if (e.Button == MouseButtons.Right)
                    MenuPopupAsked?.Invoke(e.X, e.Y, !window.IsFloating, results.GroupByBoxVisible, grid.Items.Count, grid.SelectedItems.Count > 0, true, results.HitInfo(e.Location));
            };
        }

        /// <summary>The row of a problem loaded from a file: its category, line and the solution's file of its name.</summary>
        private Row LoadedRow(string[] cells)
        {
            var row = new Row { Category = Math.Max(0, Array.IndexOf(Categories, cells[0])), File = "" };
            int.TryParse(cells.ElementAtOrDefault(4), out row.Line);
            row.Col = row.EndCol = 1;
            row.EndLine = row.Line;
            row.Item = cells.Length > 3 ? dte.Solution.FindProjectItem(cells[3]) : null;
            if (row.Item != null)
                row.File = row.Item.get_FileNames(1);
            return row;
        }

        public void ResetHighlightSettings(ref bool bMarkersDeadCode, ref bool bMarkersCodeComplexity, ref bool bMarkersCodeOptimization, ref bool bMarkersCodingStandards, ref bool bMarkersPotentialProblems)
        {
            highlight = new[] { false, bMarkersDeadCode, bMarkersCodeComplexity, bMarkersCodingStandards, bMarkersCodeOptimization, bMarkersPotentialProblems };
        }

        public void ClearMarkers(ref TextDocument tdX)
        {
            foreach (Engine engine in markers.Where(m => m != null))
                engine.ClearMarkers(tdX);
        }

        public void Shutdown()
        {
            grid.Items.Clear();
        }

        public void MarkAllInActiveTextDocument()
        {
            TextDocument document = (TextDocument)dte.ActiveDocument.Object("TextDocument");
            MarkAllInTextDocument(ref document);
        }

        public void MarkAllInTextDocument(ref TextDocument tdX)
        {
            string file = tdX.Parent.FullName;
            foreach (Row row in grid.Items.Cast<ListViewItem>().Select(i => (Row)i.Tag))
            {
                if (highlight[row.Category] && markers[row.Category] != null && string.Equals(row.File, file, StringComparison.OrdinalIgnoreCase))
                    markers[row.Category].Mark(tdX, row.Line, row.Col, row.EndLine, row.EndCol);
            }
        }

        public void ProblemFound(int CategoryKind, CodeElement oCodeElement, int Kind, string sName, int iLine, int iCol, int iEndLine, int iEndCol, string sAdditionalInfo)
        {
            var row = new Row { Category = CategoryKind >= 0 && CategoryKind < Categories.Length ? CategoryKind : 0, Line = iLine, Col = iCol, EndLine = iEndLine, EndCol = iEndCol };
            try
            {
                row.Item = oCodeElement.ProjectItem;
                row.File = row.Item.get_FileNames(1);
            }
            catch (Exception)
            {
                row.File = "";
            }
            grid.Items.Add(new ListViewItem(new[] { Categories[row.Category], Kind.ToString(), sName, System.IO.Path.GetFileName(row.File), iLine.ToString(), sAdditionalInfo }) { Tag = row });
        }

        public bool IsVisible()
        {
            return window.Visible;
        }

        public Window WindowObject()
        {
            return window;
        }

        public void ExecuteCommand(short CommandID)
        {
            switch (CommandID)
            {
                case BrowseInCode:
                    ListViewItem item = grid.SelectedItems.Cast<ListViewItem>().FirstOrDefault() ?? grid.Items.Cast<ListViewItem>().FirstOrDefault();
                    if (item != null && BrowseInCodeAsked != null)
                        BrowseInCodeAsked(((Row)item.Tag).Item, ((Row)item.Tag).Line, ((Row)item.Tag).Col);
                    break;
                case NewSearch:
                case Refresh:
                    if (OperationAsked != null)
                        OperationAsked(CommandID, "");
                    break;
                case Clear:
                    foreach (Document document in dte.Documents)
                    {
                        TextDocument text = (TextDocument)document.Object("TextDocument");
                        ClearMarkers(ref text);
                    }
                    grid.Items.Clear();
                    break;
                case Hide:
                    window.Visible = false;
                    break;
                default:
                    results.Execute(CommandID);
                    break;
            }
        }

        public bool GetOption()
        {
            return true;
        }

        public void ShowOptionsDialog()
        {
        }

        public void ShowResults()
        {
            window.Visible = true;
        }

        public void PrepareOperation(short CommandID)
        {
            grid.Items.Clear();
        }

        public void FinishOperation(short CommandID)
        {
            results.Arrange();
            window.Visible = true;
        }

        public void UpdateVisuals()
        {
        }
    }

    /// <summary>
    /// The control of the results tool window: the list of problems.
    /// </summary>
    public sealed class ResultsGrid : UserControl
    {
        public readonly ListView Grid = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true };
        public readonly ResultGrid Results;

        public ResultsGrid()
        {
            foreach (string column in new[] { "Category", "Kind", "Name", "File", "Line", "Information" })
                Grid.Columns.Add(column);
            Controls.Add(Grid);
            Results = new ResultGrid(Grid, "Code Analyzer Problems");
        }
    }
}
