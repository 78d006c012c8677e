// Stand-in for the extended find and replace COM component (AldeMex.CExtFindClass) of CodeSMART 10, which can't be
// had; ComStandIns (stubs/ole32) creates it for `New CExtFind` in 047's ExtendedFind. Init makes its two result
// panes, tool windows that host a ResultPane each (Windows.cs). ShowFindDialog asks for the text, the replacement,
// the scope (current document, open documents, entire solution), the options and the pane in a plain window and
// runs the search (Search.cs); SearchUnattended finds the selection, else the word at the caret, in the active
// document or the entire solution. The matches are listed in the pane, marked in the open documents through the
// pane's marker engine, and OperationCompleted is raised. The commands of the result pane's menu (ExecuteCommand)
// browse to a match (raising SelectInCode), search anew, refresh, clear, hide the pane and open all the files found;
// the grid's own commands (sorting, fields, grouping, files, printing) are the shared ResultGrid's (stubs/ResultPane).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using AldeMex;
using EnvDTE;
using GridEX20;
using SyvoRix.CodeSMART10.MarkerServer;

namespace ExtFindStandIn
{
    [Guid("0ACFB87E-67F6-40CA-B736-EEBCE7B07B67"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CExtFind : _CExtFind, __CExtFind_Event
    {
        private const int BrowseInCode = 1, NewSearch = 3, Refresh = 4, Clear = 5, Hide = 13, OpenAll = 14;
        private static readonly string[] WindowGuids = { "{951EF9ED-6AE7-4be4-9DD9-977452BA7A97}", "{B83811BD-7CCC-41ec-AD46-23FD73739E2B}" };

        private EnvDTE80.DTE2 dte;
        private readonly Window[] windows = new Window[2];
        private readonly ResultPane[] panes = new ResultPane[2];
        private readonly Action<TextDocument>[] clearMarkers = new Action<TextDocument>[2];
        private readonly Action<TextDocument, int, int, int, int>[] markers = new Action<TextDocument, int, int, int, int>[2];
        private readonly bool[] highlight = { true, true };
        private short lastPane = 1;
        private Search lastSearch = new Search();

        public event __CExtFind_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        public event __CExtFind_SelectInCodeEventHandler SelectInCode;
        public event __CExtFind_OperationCompletedEventHandler OperationCompleted;

        public void Init(ref EnvDTE80.DTE2 DTEObject, ref AddIn AddInObject, ref DraraRen.CAppSettings AppSettingsObject_HKCU, ref DraraRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Workspace csWorkspace, ref bool EmptyGrid, ref Engine markerServerOne, ref Engine markerServerTwo)
        {
            Engine one = markerServerOne, two = markerServerTwo;
            Open(DTEObject, AddInObject, d => one.ClearMarkers(d), (d, l, c, el, ec) => one.Mark(d, l, c, el, ec), d => two.ClearMarkers(d), (d, l, c, el, ec) => two.Mark(d, l, c, el, ec));
        }

        /// <summary>Makes the two result panes, whose matches the marker engines' calls mark and clear (the 2K5 component's too).</summary>
        internal void Open(EnvDTE80.DTE2 DTEObject, AddIn AddInObject, Action<TextDocument> clearOne, Action<TextDocument, int, int, int, int> markOne, Action<TextDocument> clearTwo, Action<TextDocument, int, int, int, int> markTwo)
        {
            dte = DTEObject;
            clearMarkers[0] = clearOne;
            clearMarkers[1] = clearTwo;
            markers[0] = markOne;
            markers[1] = markTwo;
            for (int i = 0; i < 2; i++)
            {
                object control = null;
                windows[i] = ((EnvDTE80.Windows2)dte.Windows).CreateToolWindow2(AddInObject, typeof(ResultPane).Assembly.Location, typeof(ResultPane).FullName, Caption(i + 1), WindowGuids[i], ref control);
                panes[i] = (ResultPane)control;
                panes[i].Owner = this;
                panes[i].Number = (short)(i + 1);
            }
        }

        private static string Caption(int pane)
        {
            return "Find & Replace " + pane;
        }

        /// <summary>Pane 1 or 2; any other number is the pane used last.</summary>
        private short Pane(short PaneNo)
        {
            return PaneNo == 1 || PaneNo == 2 ? PaneNo : lastPane;
        }

        public Window WindowObject(ref short PaneNo)
        {
            return PaneNo == 1 || PaneNo == 2 ? windows[PaneNo - 1] : null;
        }

        public bool IsVisible(ref short WhichOne)
        {
            return (WhichOne == 1 || WhichOne == 2) && windows[WhichOne - 1].Visible;
        }

        public void ShowResults(ref short WhichOne)
        {
            Window window = windows[Pane(WhichOne) - 1];
            window.Visible = true;
            window.Activate();
        }

        public void ShowFindDialog(ref short PaneNo)
        {
            using (var form = new FindWindow(lastSearch, Pane(PaneNo)))
            {
                if (form.ShowDialog() == DialogResult.Cancel || form.Search == null)
                    return;
                Run(form.Search, form.Pane);
            }
        }

        /// <summary>Finds the selection, else the word at the caret, as a whole word.</summary>
        public void SearchUnattended(ref short PaneNo, ref bool bSearchEntireSol)
        {
            string text = WordAtCaret();
            if (text.Length == 0)
            {
                dte.StatusBar.Text = "Find & Replace: there is no word at the caret.";
                return;
            }
            Run(new Search { Text = text, WholeWord = true, Scope = bSearchEntireSol ? SearchScope.EntireSolution : SearchScope.CurrentDocument }, Pane(PaneNo));
        }

        private string WordAtCaret()
        {
            if (dte.ActiveDocument == null)
                return "";
            var selection = (TextSelection)dte.ActiveDocument.Selection;
            if (!selection.IsEmpty)
                return selection.Text.Trim();
            EditPoint point = selection.ActivePoint.CreateEditPoint();
            string line = point.GetLines(point.Line, point.Line + 1);
            int start = Math.Min(point.LineCharOffset - 1, line.Length), end = start;
            while (start > 0 && (char.IsLetterOrDigit(line[start - 1]) || line[start - 1] == '_'))
                start--;
            while (end < line.Length && (char.IsLetterOrDigit(line[end]) || line[end] == '_'))
                end++;
            return line.Substring(start, end - start);
        }

        private void Run(Search search, short pane)
        {
            lastSearch = search;
            lastPane = pane;
            ResultPane results = panes[pane - 1];
            ClearPaneMarkers(results);
            List<Match> matches = search.Run(dte);
            int files = matches.Select(m => m.File).Distinct(StringComparer.OrdinalIgnoreCase).Count();
            string summary = search + ": " + (matches.Count == 0 ? "not found." : matches.Count + (search.Replacement == null ? " found" : " replaced") + " in " + files + " file(s).");
            results.Show(search, matches, summary);
            windows[pane - 1].Caption = Caption(pane) + " - " + search.Text;
            ShowResults(ref pane);
            MarkOpenDocuments(results);
            OperationCompleted?.Invoke();
        }

        public void ExecuteCommand(ref int CommandID, ref short PaneNo)
        {
            short pane = Pane(PaneNo);
            ResultPane results = panes[pane - 1];
            switch (CommandID)
            {
                case BrowseInCode:
                    Browse(pane);
                    break;
                case NewSearch:
                    ShowFindDialog(ref pane);
                    break;
                case Refresh:
                    if (results.LastSearch != null)
                        Run(new Search { Text = results.LastSearch.Text, Scope = results.LastSearch.Scope, MatchCase = results.LastSearch.MatchCase, WholeWord = results.LastSearch.WholeWord }, pane);
                    break;
                case Clear:
                    ClearPaneMarkers(results);
                    results.Clear();
                    break;
                case Hide:
                    windows[pane - 1].Visible = false;
                    break;
                case OpenAll:
                    foreach (string file in results.Matches.Select(m => m.File).Distinct(StringComparer.OrdinalIgnoreCase).ToList())
                        dte.ItemOperations.OpenFile(file, Constants.vsViewKindTextView);
                    break;
                default:
                    results.Grid.Execute(CommandID);
                    break;
            }
        }

        /// <summary>Opens the file of the pane's selected match (else its first), selects the match and raises SelectInCode.</summary>
        internal void Browse(short pane)
        {
            Match match = panes[pane - 1].Selected;
            if (match == null)
                return;
            dte.ItemOperations.OpenFile(match.File, Constants.vsViewKindTextView);
            var selection = (TextSelection)dte.ActiveDocument.Selection;
            selection.MoveToLineAndOffset(match.Line, match.Column, false);
            selection.MoveToLineAndOffset(match.Line, match.Column + match.Length, true);
            int line = match.Line;
            SelectInCode?.Invoke(ref line);
        }

        /// <summary>The matches loaded from a file replace the pane's, as a search's do; they are no search to refresh.</summary>
        internal void Loaded(short pane, List<Match> matches)
        {
            ResultPane results = panes[pane - 1];
            ClearPaneMarkers(results);
            results.Show(null, matches, "Loaded from a file: " + matches.Count + " row(s).");
            MarkOpenDocuments(results);
        }

        internal void PopupAsked(short pane, ListViewHitTestInfo hit, string info)
        {
            ResultPane results = panes[pane - 1];
            jgexHitTestConstants hitTest = hit.Item != null ? jgexHitTestConstants.jgexHTCell : jgexHitTestConstants.jgexHTBackGround;
            bool docked = true, groupByBoxVisible = results.Grid.GroupByBoxVisible, isRowSelected = results.IsRowSelected, canRefresh = results.LastSearch != null;
            int rowCount = results.Matches.Count;
            FindMenuPopupAsked?.Invoke(ref hitTest, ref pane, ref docked, ref groupByBoxVisible, ref rowCount, ref isRowSelected, ref canRefresh, ref info);
        }

        public void ResetHighlightSettings(ref bool bMarkersExtFind, ref short iPane)
        {
            short pane = Pane(iPane);
            highlight[pane - 1] = bMarkersExtFind;
            ClearPaneMarkers(panes[pane - 1]);
            MarkOpenDocuments(panes[pane - 1]);
        }

        public void ColorResultPaneIsChanged(ref short PaneNo)
        {
            short pane = Pane(PaneNo);
            ClearPaneMarkers(panes[pane - 1]);
            MarkOpenDocuments(panes[pane - 1]);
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
            foreach (ResultPane results in panes)
                Mark(results, tdX);
        }

        public void ClearMarkers(ref TextDocument tdX)
        {
            foreach (Action<TextDocument> clear in clearMarkers)
                Marking(clear, tdX);
        }

        private void Mark(ResultPane results, TextDocument document)
        {
            if (!highlight[results.Number - 1])
                return;
            string file = document.Parent.FullName;
            foreach (Match match in results.Matches.Where(m => string.Equals(m.File, file, StringComparison.OrdinalIgnoreCase)))
                Marking(d => markers[results.Number - 1](d, match.Line, match.Column, match.Line, match.Column + match.Length), document);
        }

        private void MarkOpenDocuments(ResultPane results)
        {
            foreach (string file in results.Matches.Select(m => m.File).Distinct(StringComparer.OrdinalIgnoreCase).ToList())
            {
                TextDocument document = Search.OpenDocument(dte, file);
                if (document != null)
                    Mark(results, document);
            }
        }

        private void ClearPaneMarkers(ResultPane results)
        {
            foreach (string file in results.Matches.Select(m => m.File).Distinct(StringComparer.OrdinalIgnoreCase).ToList())
            {
                TextDocument document = Search.OpenDocument(dte, file);
                if (document != null)
                    Marking(clearMarkers[results.Number - 1], document);
            }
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
            catch (System.IO.FileNotFoundException)
            {
            }
        }

        public void RestorePositions()
        {
        }

        /// <summary>Clears the markers and closes the panes; a new CExtFind makes its own.</summary>
        public void Shutdown()
        {
            for (int i = 0; i < 2; i++)
            {
                ClearPaneMarkers(panes[i]);
                windows[i].Close(vsSaveChanges.vsSaveChangesNo);
            }
        }
    }
}
