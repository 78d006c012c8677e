// Stand-in for the spelling checker COM component (ZenteNia.CSpCheckerClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `new CSpCheckerClass()`. It checks the words of the active document's comments
// and string literals against words.txt, beside this assembly (one word a line, any case), keeps the words it
// doesn't know as its results, marks them through the marker engine it is handed, and raises SelectInCode for
// the result that BrowseInCode asks for. Its tool window ("Spelling Checker Results", made by Init) lists the
// results of the last check, shown by it (lvwResults: word, line), whose right click asks for the result pane's menu
// (SpellMenuPopupAsked, with the hit column's tag); the grid's own commands (sorting, fields, grouping, files,
// printing) are the shared ResultGrid's (stubs/ResultPane), whose loaded rows are the active document's results.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using EnvDTE;
using SyvoRix.CodeSMART10.MarkerServer;
using ZenteNia;
using ResultPaneStandIn;

namespace SpCheckerStandIn
{
    [Guid("D7ADC623-918A-4509-BCA3-B46B89F7596C"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CSpChecker : _CSpChecker, __CSpChecker_Event
    {
        private const int BrowseInCode = 0x1, NewSearch = 0x2, Refresh = 0x3, Clear = 0x4, Hide = 0xC;

        private sealed class Misspelling
        {
            public TextDocument Document;
            public int Line, Column;
            public string Word;
        }

        private EnvDTE80.DTE2 dte;
        private Engine markerServer;
        private HashSet<string> dictionary;
        private bool highlight = true;
        private Window window;
        private ListView list;
        private ResultGrid grid;
        private readonly List<Misspelling> results = new List<Misspelling>();

        public event __CSpChecker_SpellMenuPopupAskedEventHandler SpellMenuPopupAsked;
        public event __CSpChecker_SelectInCodeEventHandler SelectInCode;

        public void Init(ref EnvDTE80.DTE2 oDTE, ref AddIn oAddIn, ref DraraRen.CAppSettings AppSettingsObject_HKCU, ref DraraRen.CAppSettings AppSettingsObject_HKLM, ref DAO.Workspace csWorkspace, ref bool EmptyGrid, ref Engine markerServer)
        {
            dte = oDTE;
            this.markerServer = markerServer;
            string file = Path.Combine(Path.GetDirectoryName(typeof(CSpChecker).Assembly.Location), "words.txt");
            dictionary = new HashSet<string>(File.ReadAllLines(file).Select(w => w.Trim()).Where(w => w.Length > 0), StringComparer.OrdinalIgnoreCase);
            object control = null;
            window = ((EnvDTE80.Windows2)oDTE.Windows).CreateToolWindow2(oAddIn, typeof(SpellingPane).Assembly.Location, typeof(SpellingPane).FullName,
                "Spelling Checker Results", "{" + typeof(SpellingPane).GUID + "}", ref control);
            list = ((SpellingPane)control).Results;
            grid = ((SpellingPane)control).Grid;
            grid.RowOf = LoadedResult;
            grid.Loaded += () =>
            {
                ClearAll();
                results.AddRange(list.Items.Cast<ListViewItem>().Select(i => (Misspelling)i.Tag).Where(r => r.Document != null));
                MarkAllInActiveTextDocument();
            };
            list.MouseUp += (sender, e) =>
            {
                if (e.Button != MouseButtons.Right)
                    return;
                GridEX20.jgexHitTestConstants hitTest = list.HitTest(e.Location).Item != null ? GridEX20.jgexHitTestConstants.jgexHTCell : GridEX20.jgexHitTestConstants.jgexHTBackGround;
                bool docked = true, groupByBoxVisible = grid.GroupByBoxVisible, isRowSelected = list.SelectedItems.Count > 0, canRefresh = true;
                int rowCount = list.Items.Count;
                string info = grid.HitInfo(e.Location);
                SpellMenuPopupAsked?.Invoke(ref hitTest, ref docked, ref groupByBoxVisible, ref rowCount, ref isRowSelected, ref canRefresh, ref info);
            };
        }

        /// <summary>A result loaded from a file (word, line): the word at that line of the active document.</summary>
        private Misspelling LoadedResult(string[] cells)
        {
            var result = new Misspelling { Document = ActiveTextDocument(), Word = cells[0], Column = 1 };
            int.TryParse(cells.ElementAtOrDefault(1), out result.Line);
            if (result.Document != null && result.Line >= 1 && result.Line <= result.Document.EndPoint.Line)
                result.Column = Math.Max(1, result.Document.StartPoint.CreateEditPoint().GetLines(result.Line, result.Line + 1).IndexOf(result.Word) + 1);
            return result;
        }

        /// <summary>Clears the results and their markers.</summary>
        private void ClearAll()
        {
            foreach (TextDocument document in results.Select(r => r.Document).Distinct().ToList())
                Marking(() => markerServer.ClearMarkers(document));
            results.Clear();
        }

        public void ExecuteCommand(ref int CommandID)
        {
            switch (CommandID)
            {
                case NewSearch:
                case Refresh:
                    bool noMsgBox = true;
                    DoSpellingCheck(ref noMsgBox);
                    break;
                case BrowseInCode:
                    if (results.Count > 0 && SelectInCode != null)
                        SelectInCode(results[0].Line);
                    break;
                case Clear:
                    ClearAll();
                    list.Items.Clear();
                    break;
                case Hide:
                    window.Visible = false;
                    break;
                default:
                    // The component's numbers are one below the other result panes' up to Hide (12).
                    grid.Execute(CommandID < ResultGrid.GroupByThisField ? CommandID + 1 : CommandID);
                    break;
            }
        }

        /// <summary>Checks the active document; its earlier results are replaced.</summary>
        public void DoSpellingCheck(ref bool NoMsgBox)
        {
            results.Clear();
            list.Items.Clear();
            TextDocument document = ActiveTextDocument();
            if (document == null)
                return;
            bool basic = document.Language == "Basic";
            string[] lines = document.StartPoint.CreateEditPoint().GetText(document.EndPoint).Split('\n');
            for (int line = 0; line < lines.Length; line++)
            {
                foreach (KeyValuePair<int, string> word in WordsToCheck(lines[line].TrimEnd('\r'), basic))
                {
                    if (!dictionary.Contains(word.Value))
                        results.Add(new Misspelling { Document = document, Line = line + 1, Column = word.Key + 1, Word = word.Value });
                }
            }
            list.Items.AddRange(results.Select(r => new ListViewItem(new[] { r.Word, r.Line.ToString() }) { Tag = r }).ToArray());
            grid.Arrange();
            window.Visible = true;
        }

        /// <summary>The words (by their 0-based column) of a line's string literals and of its comment, which
        /// starts outside a string at // (C#) or at ' (Visual Basic; in C# it opens a character). Words with a
        /// capital after the first letter are names, not words, and are left alone.</summary>
        private static IEnumerable<KeyValuePair<int, string>> WordsToCheck(string text, bool basic)
        {
            bool inString = false, inComment = false;
            int start = -1;
            for (int i = 0; i <= text.Length; i++)
            {
                char c = i < text.Length ? text[i] : ' ';
                if (char.IsLetter(c))
                {
                    if (start < 0)
                        start = i;
                    continue;
                }
                if (start >= 0 && (inString || inComment))
                {
                    string word = text.Substring(start, i - start);
                    if (!word.Skip(1).Any(char.IsUpper))
                        yield return new KeyValuePair<int, string>(start, word);
                }
                start = -1;
                if (inComment)
                    continue;
                if (c == '"')
                    inString = !inString;
                else if (!inString && ((basic && c == '\'') || (c == '/' && i + 1 < text.Length && text[i + 1] == '/')))
                    inComment = true;
            }
        }

        private TextDocument ActiveTextDocument()
        {
            Document document = dte.ActiveDocument;
            return document == null ? null : (TextDocument)document.Object("TextDocument");
        }

        public void ResetHighlightSettings(ref bool bMarkersSpellChecker)
        {
            highlight = bMarkersSpellChecker;
            TextDocument document = ActiveTextDocument();
            if (document == null)
                return;
            if (highlight)
                MarkAllInTextDocument(ref document);
            else
                ClearMarkers(ref document);
        }

        public void ClearMarkers(ref TextDocument tdX)
        {
            markerServer.ClearMarkers(tdX);
        }

        public void MarkAllInActiveTextDocument()
        {
            TextDocument document = ActiveTextDocument();
            if (document != null)
                MarkAllInTextDocument(ref document);
        }

        public void MarkAllInTextDocument(ref TextDocument tdX)
        {
            if (!highlight)
                return;
            string path = tdX.Parent.FullName;
            TextDocument document = tdX;
            foreach (Misspelling result in results.Where(r => r.Document.Parent.FullName == path))
                Marking(() => markerServer.Mark(document, result.Line, result.Column, result.Line, result.Column + result.Word.Length));
        }

        /// <summary>
        /// A marker engine's call. The engine draws in Visual Studio's WPF editor: under Mono, which has no WPF
        /// (PresentationFramework), it fails, and the document stays unmarked.
        /// </summary>
        private static void Marking(Action call)
        {
            try
            {
                call();
            }
            catch (FileNotFoundException)
            {
            }
        }

        public void Show()
        {
            window.Visible = true;
        }

        public void Shutdown()
        {
            results.Clear();
            window?.Close(vsSaveChanges.vsSaveChangesNo);
            window = null;
        }

        public Window WindowObject()
        {
            return window;
        }

        public void UpdateVisuals()
        {
        }
    }

    public class SpellingPane : UserControl
    {
        public readonly ListView Results = new ListView { Name = "lvwResults", Dock = DockStyle.Fill, View = View.Details };
        public readonly ResultGrid Grid;

        public SpellingPane()
        {
            Results.Columns.Add("Word");
            Results.Columns.Add("Line");
            Controls.Add(Results);
            Grid = new ResultGrid(Results, "Spelling Checker Results");
        }
    }
}
