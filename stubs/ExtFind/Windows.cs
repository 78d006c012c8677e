// Part of the extended find and replace stand-in (see CExtFind.cs): a result pane (the control that each of the
// two tool windows hosts: a summary line over a list of the matches, one row a match) and the find and replace
// window, plain Windows Forms in place of the component's grid and dialog; the grid's own commands are the shared
// ResultGrid's (stubs/ResultPane), whose loaded rows become the pane's matches.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using ResultPaneStandIn;

namespace ExtFindStandIn
{
    public sealed class ResultPane : UserControl
    {
        private static readonly string[] Columns = { "File", "Line", "Column", "Text" };

        private readonly Label summary = new Label { Name = "lblSummary", Dock = DockStyle.Top, Height = 20 };
        private readonly ListView list = new ListView { Name = "lvwResults", Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true, MultiSelect = false };

        internal CExtFind Owner;
        internal short Number;
        internal Search LastSearch;
        internal List<Match> Matches = new List<Match>();
        internal readonly ResultGrid Grid;

        public ResultPane()
        {
            foreach (string column in Columns)
                list.Columns.Add(column, column == "Text" ? 300 : 80);
            Controls.Add(list);
            Controls.Add(summary);
            Grid = new ResultGrid(list, "Find & Replace");
            Grid.RowOf = cells => new Match { File = cells[0], Line = Cell(cells, 1), Column = Math.Max(1, Cell(cells, 2)), Text = cells.ElementAtOrDefault(3) ?? "" };
            Grid.Loaded += () => Owner?.Loaded(Number, list.Items.Cast<ListViewItem>().Select(i => (Match)i.Tag).ToList());
            list.DoubleClick += (s, e) => Owner?.Browse(Number);
            list.MouseUp += (s, e) =>
            {
                if (e.Button == MouseButtons.Right)
                    Owner?.PopupAsked(Number, list.HitTest(e.Location), Grid.HitInfo(e.Location));
            };
        }

        private static int Cell(string[] cells, int index)
        {
            int.TryParse(cells.ElementAtOrDefault(index), out int number);
            return number;
        }

        /// <summary>The match of the selected row, else the first.</summary>
        internal Match Selected
        {
            get { return list.SelectedItems.Count > 0 ? (Match)list.SelectedItems[0].Tag : Matches.FirstOrDefault(); }
        }

        internal bool IsRowSelected
        {
            get { return list.SelectedItems.Count > 0; }
        }

        internal void Show(Search search, List<Match> matches, string text)
        {
            LastSearch = search;
            Matches = matches;
            summary.Text = text;
            Fill();
        }

        internal void Clear()
        {
            Matches = new List<Match>();
            summary.Text = "";
            Fill();
        }

        private void Fill()
        {
            list.BeginUpdate();
            list.Items.Clear();
            list.Items.AddRange(Matches.Select(m => new ListViewItem(new[] { m.File, m.Line.ToString(), m.Column.ToString(), m.Text }) { Tag = m }).ToArray());
            list.EndUpdate();
            Grid.Arrange();
        }
    }

    /// <summary>The find and replace window: the text, the replacement, the scope, the options and the pane.</summary>
    public sealed class FindWindow : Form
    {
        private readonly TextBox find = new TextBox { Name = "txtFind", Left = 100, Top = 10, Width = 280 };
        private readonly TextBox replace = new TextBox { Name = "txtReplace", Left = 100, Top = 40, Width = 280 };
        private readonly ComboBox scope = new ComboBox { Name = "cboScope", Left = 100, Top = 70, Width = 280, DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly CheckBox matchCase = new CheckBox { Name = "chkMatchCase", Text = "Match case", Left = 100, Top = 100, Width = 130 };
        private readonly CheckBox wholeWord = new CheckBox { Name = "chkWholeWord", Text = "Whole word", Left = 240, Top = 100, Width = 130 };
        private readonly RadioButton pane1 = new RadioButton { Name = "optPane1", Text = "Results in pane 1", Left = 100, Top = 130, Width = 130 };
        private readonly RadioButton pane2 = new RadioButton { Name = "optPane2", Text = "Results in pane 2", Left = 240, Top = 130, Width = 130 };
        private readonly Label message = new Label { Name = "lblMessage", Left = 10, Top = 160, Width = 370 };

        public FindWindow(Search search, short pane)
        {
            Text = "Find and Replace";
            Width = 410;
            Height = 250;
            StartPosition = FormStartPosition.CenterScreen;
            scope.Items.AddRange(new object[] { "Current document", "All open documents", "Entire solution" });
            find.Text = search.Text;
            replace.Text = search.Replacement ?? "";
            scope.SelectedIndex = (int)search.Scope;
            matchCase.Checked = search.MatchCase;
            wholeWord.Checked = search.WholeWord;
            (pane == 2 ? pane2 : pane1).Checked = true;
            var findButton = new Button { Name = "btnFind", Text = "Find", Left = 130, Top = 185 };
            var replaceButton = new Button { Name = "btnReplace", Text = "Replace All", Left = 215, Top = 185 };
            var cancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 300, Top = 185 };
            findButton.Click += (s, e) => Confirm(DialogResult.OK);
            replaceButton.Click += (s, e) => Confirm(DialogResult.Yes);
            Controls.Add(new Label { Text = "Find what:", Left = 10, Top = 13, Width = 85 });
            Controls.Add(new Label { Text = "Replace with:", Left = 10, Top = 43, Width = 85 });
            Controls.Add(new Label { Text = "Look in:", Left = 10, Top = 73, Width = 85 });
            Controls.AddRange(new Control[] { find, replace, scope, matchCase, wholeWord, pane1, pane2, message, findButton, replaceButton, cancel });
            AcceptButton = findButton;
            CancelButton = cancel;
        }

        /// <summary>The search asked for, once Find or Replace All closed the window; else null.</summary>
        public Search Search { get; private set; }

        public short Pane
        {
            get { return (short)(pane2.Checked ? 2 : 1); }
        }

        /// <summary>A search needs a text to find; without one the window stays open and says so.</summary>
        private void Confirm(DialogResult result)
        {
            if (find.Text.Length == 0)
            {
                message.Text = "There is no text to find.";
                return;
            }
            Search = new Search
            {
                Text = find.Text,
                Replacement = result == DialogResult.Yes ? replace.Text : null,
                Scope = (SearchScope)scope.SelectedIndex,
                MatchCase = matchCase.Checked,
                WholeWord = wholeWord.Checked
            };
            DialogResult = result;
        }
    }
}
