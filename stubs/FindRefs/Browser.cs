// Stand-in for the result pane browsers of CodeSMART 10's cross references component (PelveRix.CBrowserClass,
// CrossReferences.cs) and bookmarks component (SynoLia.CBrowserClass, Bookmarks.cs), which can't be had;
// ComStandIns (stubs/ole32) creates them for 054's `New PelveRix.CBrowser` and `New SynoLia.CBrowser`. Init makes
// the browser's result pane: a tool window that hosts a ResultPane (a summary line over a list, one row a place
// found). The rows are marked in the open documents through the marker engine handed to Init. The commands of the
// result pane's menu (ExecuteCommand) browse to a row (selecting it in the code and raising SelectInCode), search
// anew, refresh, clear and hide the pane; the grid's own commands (sorting, fields, grouping, files, printing) are
// the shared ResultGrid's (stubs/ResultPane), whose loaded rows become the browser's rows. CodeSMART 2008's browsers for VS 2005 (BrisaRa.CBrowserClass and
// ObvaVo.CBrowserClass, Browsers2K5.cs) are these two with that edition's Init and events.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using EnvDTE;
using GridEX20;
using ResultPaneStandIn;
using SyvoRix.CodeSMART10.MarkerServer;

namespace FindRefsStandIn
{
    /// <summary>A place found: its file, line, column and length, and the texts of its row's cells.</summary>
    public sealed class Row
    {
        public string File;
        public int Line, Column, Length;
        public string[] Cells;
    }

    public abstract class Browser
    {
        private const int BrowseInCode = 1, NewSearch = 3, Refresh = 4, Clear = 5, Hide = 13;

        protected EnvDTE80.DTE2 dte;
        private Window window;
        private ResultPane pane;
        private Action<TextDocument, int, int, int, int> mark;
        private Action<TextDocument> clearMarkers;
        private bool highlight = true;

        protected abstract string Caption { get; }
        protected abstract string WindowGuid { get; }
        protected abstract string[] Columns { get; }

        /// <summary>Runs a new search, as the pane's New Search command asks.</summary>
        protected abstract void Search();

        /// <summary>Runs the last search again; false when there was none.</summary>
        protected abstract bool Rerun();

        protected abstract bool CanRefresh { get; }
        protected abstract void RaiseSelectInCode(int line);
        protected abstract void RaisePopupAsked(jgexHitTestConstants hitTest, bool groupByBoxVisible, int rowCount, bool isRowSelected, bool canRefresh, string info);

        public void Init(ref EnvDTE80.DTE2 DTEObject, ref AddIn AddInObject, ref DraraRen.CAppSettings AppSettingsObject_HKCU, ref DraraRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Workspace WorkspaceObject, ref bool EmptyGrid, ref Engine markerServer)
        {
            Init(DTEObject, AddInObject, markerServer.Mark, markerServer.ClearMarkers);
        }

        /// <summary>Makes the pane; the rows are marked and cleared through the marker engine's two calls.</summary>
        protected void Init(EnvDTE80.DTE2 DTEObject, AddIn AddInObject, Action<TextDocument, int, int, int, int> mark, Action<TextDocument> clearMarkers)
        {
            dte = DTEObject;
            this.mark = mark;
            this.clearMarkers = clearMarkers;
            object control = null;
            window = ((EnvDTE80.Windows2)dte.Windows).CreateToolWindow2(AddInObject, typeof(ResultPane).Assembly.Location, typeof(ResultPane).FullName, Caption, WindowGuid, ref control);
            pane = (ResultPane)control;
            pane.Owner = this;
            pane.SetColumns(Columns, Caption);
            pane.Grid.RowOf = cells => new Row { File = cells[0], Line = Number(cells, 1), Column = Math.Max(1, Number(cells, 2)), Cells = cells };
            pane.Grid.Loaded += () => Show(pane.Items.Select(i => (Row)i.Tag).ToList(), "Loaded from a file.", "loaded");
        }

        private static int Number(string[] cells, int index)
        {
            int.TryParse(cells.ElementAtOrDefault(index), out int number);
            return number;
        }

        /// <summary>Lists the rows in the pane, titled by what was searched, shows it and marks the rows in the open documents.</summary>
        protected void Show(List<Row> rows, string summary, string title)
        {
            ClearPaneMarkers();
            pane.Show(rows, summary);
            window.Caption = Caption + " - " + title;
            ShowResults();
            MarkOpenDocuments();
        }

        protected void Say(string text)
        {
            dte.StatusBar.Text = Caption + ": " + text;
        }

        public Window WindowObject()
        {
            return window;
        }

        public bool IsVisible()
        {
            return window.Visible;
        }

        public void ShowResults()
        {
            window.Visible = true;
            window.Activate();
        }

        public void ExecuteCommand(ref int CommandID)
        {
            switch (CommandID)
            {
                case BrowseInCode:
                    Browse();
                    break;
                case NewSearch:
                    Search();
                    break;
                case Refresh:
                    Rerun();
                    break;
                case Clear:
                    ClearPaneMarkers();
                    pane.Show(new List<Row>(), "");
                    break;
                case Hide:
                    window.Visible = false;
                    break;
                default:
                    pane.Grid.Execute(CommandID);
                    break;
            }
        }

        /// <summary>Opens the file of the selected row (else the first), selects its place and raises SelectInCode.</summary>
        internal void Browse()
        {
            Row row = pane.Selected;
            if (row == null)
                return;
            dte.ItemOperations.OpenFile(row.File, Constants.vsViewKindTextView);
            var selection = (TextSelection)dte.ActiveDocument.Selection;
            selection.MoveToLineAndOffset(row.Line, row.Column, false);
            selection.MoveToLineAndOffset(row.Line, row.Column + row.Length, true);
            RaiseSelectInCode(row.Line);
        }

        internal void PopupAsked(ListViewHitTestInfo hit, string info)
        {
            jgexHitTestConstants hitTest = hit.Item != null ? jgexHitTestConstants.jgexHTCell : jgexHitTestConstants.jgexHTBackGround;
            RaisePopupAsked(hitTest, pane.Grid.GroupByBoxVisible, pane.Rows.Count, pane.IsRowSelected, CanRefresh, info);
        }

        public void ResetHighlightSettings(ref bool bMarkers)
        {
            highlight = bMarkers;
            ClearPaneMarkers();
            MarkOpenDocuments();
        }

        public void UpdateVisuals()
        {
            MarkAllInActiveTextDocument();
        }

        public void MarkAllInActiveTextDocument()
        {
            if (dte.ActiveDocument == null)
                return;
            var document = (TextDocument)dte.ActiveDocument.Object("TextDocument");
            MarkAllInTextDocument(ref document);
        }

        public void MarkAllInTextDocument(ref TextDocument tdX)
        {
            if (!highlight)
                return;
            string file = tdX.Parent.FullName;
            foreach (Row row in pane.Rows.Where(r => string.Equals(r.File, file, StringComparison.OrdinalIgnoreCase)))
                Marking(d => mark(d, row.Line, row.Column, row.Line, row.Column + row.Length), tdX);
        }

        public void ClearMarkers(ref TextDocument tdX)
        {
            Marking(clearMarkers, tdX);
        }

        private void MarkOpenDocuments()
        {
            foreach (TextDocument document in OpenDocumentsOfRows())
            {
                TextDocument marked = document;
                MarkAllInTextDocument(ref marked);
            }
        }

        private void ClearPaneMarkers()
        {
            foreach (TextDocument document in OpenDocumentsOfRows())
                Marking(clearMarkers, document);
        }

        private List<TextDocument> OpenDocumentsOfRows()
        {
            return pane.Rows.Select(r => r.File).Distinct(StringComparer.OrdinalIgnoreCase).Select(f => OpenDocument(dte, f)).Where(d => d != null).ToList();
        }

        /// <summary>
        /// A marker engine's call. The engine draws in Visual Studio's WPF editor: under Mono, which has no WPF
        /// (PresentationFramework), it fails, and the document stays unmarked.
        /// </summary>
        private static void Marking(Action<TextDocument> call, TextDocument document)
        {
            try
            {
                call(document);
            }
            catch (FileNotFoundException)
            {
            }
        }

        public void RestorePositions()
        {
        }

        /// <summary>Clears the markers and closes the pane; a new browser makes its own.</summary>
        public void Shutdown()
        {
            ClearPaneMarkers();
            window.Close(vsSaveChanges.vsSaveChangesNo);
        }

        /// <summary>The source files (C# and VB) of the solution's projects.</summary>
        protected static List<string> SolutionFiles(EnvDTE80.DTE2 dte)
        {
            var files = new List<string>();
            foreach (Project project in dte.Solution.Projects)
                AddFiles(project.ProjectItems, files);
            return files.Where(f => f.EndsWith(".vb", StringComparison.OrdinalIgnoreCase) || f.EndsWith(".cs", StringComparison.OrdinalIgnoreCase))
                .Distinct(StringComparer.OrdinalIgnoreCase).ToList();
        }

        private static void AddFiles(ProjectItems items, List<string> files)
        {
            if (items == null)
                return;
            foreach (ProjectItem item in items)
            {
                string file = item.FileCount > 0 ? item.FileNames[1] : null;
                if (file != null && File.Exists(file))
                    files.Add(file);
                AddFiles(item.ProjectItems, files);
                if (item.SubProject != null)
                    AddFiles(item.SubProject.ProjectItems, files);
            }
        }

        /// <summary>The file's text: its open document's where the IDE has it open, else the file's on disk.</summary>
        protected static string Text(EnvDTE80.DTE2 dte, string file)
        {
            TextDocument document = OpenDocument(dte, file);
            return document != null ? document.StartPoint.CreateEditPoint().GetText(document.EndPoint) : File.ReadAllText(file);
        }

        private static TextDocument OpenDocument(EnvDTE80.DTE2 dte, string file)
        {
            foreach (Document document in dte.Documents)
                if (string.Equals(document.FullName, file, StringComparison.OrdinalIgnoreCase))
                    return (TextDocument)document.Object("TextDocument");
            return null;
        }

        /// <summary>The line's text, without its indent.</summary>
        protected static string LineText(Microsoft.CodeAnalysis.SyntaxTree tree, int line)
        {
            return tree.GetText().Lines[line - 1].ToString().Trim();
        }
    }

    /// <summary>The control of a browser's tool window: a summary line over a list of the rows.</summary>
    public sealed class ResultPane : UserControl
    {
        private readonly Label summary = new Label { Name = "lblSummary", Dock = DockStyle.Top, Height = 20 };
        private readonly ListView list = new ListView { Name = "lvwResults", Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true, MultiSelect = false };

        internal Browser Owner;
        internal List<Row> Rows = new List<Row>();
        internal ResultGrid Grid;

        public ResultPane()
        {
            Controls.Add(list);
            Controls.Add(summary);
            list.DoubleClick += (s, e) => Owner?.Browse();
            list.MouseUp += (s, e) =>
            {
                if (e.Button == MouseButtons.Right)
                    Owner?.PopupAsked(list.HitTest(e.Location), Grid.HitInfo(e.Location));
            };
        }

        internal void SetColumns(string[] columns, string title)
        {
            foreach (string column in columns)
                list.Columns.Add(column, column == "Text" ? 300 : 80);
            Grid = new ResultGrid(list, title);
        }

        internal IEnumerable<ListViewItem> Items
        {
            get { return list.Items.Cast<ListViewItem>(); }
        }

        /// <summary>The row selected, else the first.</summary>
        internal Row Selected
        {
            get { return list.SelectedItems.Count > 0 ? (Row)list.SelectedItems[0].Tag : Rows.FirstOrDefault(); }
        }

        internal bool IsRowSelected
        {
            get { return list.SelectedItems.Count > 0; }
        }

        internal void Show(List<Row> rows, string text)
        {
            Rows = rows;
            summary.Text = text;
            Fill();
        }

        private void Fill()
        {
            list.BeginUpdate();
            list.Items.Clear();
            list.Items.AddRange(Rows.Select(r => new ListViewItem(r.Cells) { Tag = r }).ToArray());
            list.EndUpdate();
            Grid.Arrange();
        }
    }
}
