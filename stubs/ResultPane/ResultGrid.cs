// The grid of the product's result panes (each result component's grid), which can't be had: one implementation that
// the result pane stand-ins share (QuadaRo, DesignerAnalyzer, XmlAnalyzer, FindRefs, ExtFind, SpChecker). A pane hands
// it its list, whose columns it works on, and hands it the grid's own commands of the result pane's menu (Execute, in
// the numbers of the components' ECommands): Sort By sorts the rows by a column the user picks (the same column again for the
// other order); Show Fields shows the columns the user ticks and hides the others; Group By groups the rows by the
// first column (again to ungroup); Group By This Field groups them by the column of the menu's tag (HitInfo: C and the
// column, R and the grouped column to ungroup); Group By Box shows or hides a line over the list naming the grouping
// (GroupByBoxVisible); Save File writes the rows (a header of the column names, then one tab-separated line a row) to
// a file the user picks, and Load File reads such a file back into the list; Print prints the shown columns of the
// rows through a PrintDocument (a print dialog where a printer is installed, else a print preview).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace ResultPaneStandIn
{
    public sealed class ResultGrid
    {
        public const int LoadFile = 6, SaveFile = 7, PrintPreview = 8, GroupByBox = 9, ShowFields = 10, GroupBy = 11, Sort = 12, GroupByThisField = 100, RemoveGroup = 200;

        private static string lastFile = "";
        private readonly ListView list;
        private readonly string title;
        private Label box;
        private bool boxShown;
        private readonly Dictionary<int, int> hiddenWidths = new Dictionary<int, int>();
        private int sortColumn = -1;
        private bool descending;

        /// <summary>The pane's own row (the item's Tag) for the cells of a row loaded from a file; none if not set.</summary>
        public Func<string[], object> RowOf;

        /// <summary>Raised once Load File has put the rows of a file into the list.</summary>
        public event Action Loaded;

        public int GroupedColumn { get; private set; } = -1;

        /// <summary>The grid of the list, which its pane holds; the group by box goes over the list once it is asked for.</summary>
        public ResultGrid(ListView list, string title)
        {
            this.list = list;
            this.title = title;
        }

        public bool GroupByBoxVisible
        {
            get { return boxShown; }
        }

        /// <summary>The menu's tag for the column at the point: C and the column, R and the grouped column; none outside the columns.</summary>
        public string HitInfo(Point location)
        {
            int left = 0;
            foreach (ColumnHeader column in list.Columns.Cast<ColumnHeader>().OrderBy(c => c.DisplayIndex))
            {
                if (location.X >= left && location.X < left + column.Width)
                    return (column.Index == GroupedColumn ? "R" : "C") + column.Index;
                left += column.Width;
            }
            return "";
        }

        /// <summary>Runs a grid command of the result pane's menu; false for any other command.</summary>
        public bool Execute(int command)
        {
            switch (command)
            {
                case Sort:
                    SortBy();
                    break;
                case ShowFields:
                    PickFields();
                    break;
                case GroupBy:
                    Group(GroupedColumn >= 0 ? -1 : 0);
                    break;
                case GroupByBox:
                    if (box == null)
                    {
                        box = new Label { Name = "lblGroupBy", Dock = DockStyle.Top, Height = 20, Visible = false };
                        list.Parent.Controls.Add(box);
                        Arrange();
                    }
                    boxShown = !boxShown;
                    box.Visible = boxShown;
                    break;
                case SaveFile:
                    Save();
                    break;
                case LoadFile:
                    Load();
                    break;
                case PrintPreview:
                    Print();
                    break;
                default:
                    if (command >= GroupByThisField && command < RemoveGroup)
                        Group(command - GroupByThisField);
                    else if (command >= RemoveGroup)
                        Group(-1);
                    else
                        return false;
                    break;
            }
            return true;
        }

        /// <summary>Groups the rows by the column's values; -1 ungroups them.</summary>
        public void Group(int column)
        {
            GroupedColumn = column;
            Arrange();
        }

        /// <summary>Puts the list's rows in the order and groups asked for; a pane calls it when it has filled the list anew.</summary>
        public void Arrange()
        {
            list.BeginUpdate();
            List<ListViewItem> items = list.Items.Cast<ListViewItem>().ToList();
            if (sortColumn >= 0)
            {
                items = descending ? items.OrderByDescending(i => i, new CellOrder(sortColumn)).ToList() : items.OrderBy(i => i, new CellOrder(sortColumn)).ToList();
                list.Items.Clear();
                list.Items.AddRange(items.ToArray());
            }
            list.Groups.Clear();
            foreach (ListViewItem item in items)
            {
                string key = GroupedColumn >= 0 ? Cell(item, GroupedColumn) : null;
                item.Group = key == null ? null : list.Groups[key] ?? list.Groups.Add(key, key);
            }
            list.ShowGroups = GroupedColumn >= 0;
            if (box != null)
                box.Text = GroupedColumn >= 0 ? "Grouped by " + list.Columns[GroupedColumn].Text : "Not grouped";
            list.EndUpdate();
        }

        private void SortBy()
        {
            var fields = new ListBox { Name = "lstFields" };
            fields.Items.AddRange(ColumnNames());
            fields.SelectedIndex = Math.Max(sortColumn, 0);
            using (var window = new FieldsWindow("Sort By", fields))
            {
                if (window.ShowDialog() != DialogResult.OK || fields.SelectedIndex < 0)
                    return;
                descending = fields.SelectedIndex == sortColumn && !descending;
                sortColumn = fields.SelectedIndex;
            }
            Arrange();
        }

        private void PickFields()
        {
            var fields = new CheckedListBox { Name = "lstFields", CheckOnClick = true };
            foreach (ColumnHeader column in list.Columns)
                fields.Items.Add(column.Text, !hiddenWidths.ContainsKey(column.Index));
            using (var window = new FieldsWindow("Show Fields", fields))
            {
                if (window.ShowDialog() != DialogResult.OK)
                    return;
            }
            foreach (ColumnHeader column in list.Columns)
            {
                bool shown = fields.GetItemChecked(column.Index);
                if (!shown && !hiddenWidths.ContainsKey(column.Index))
                {
                    hiddenWidths[column.Index] = column.Width;
                    column.Width = 0;
                }
                else if (shown && hiddenWidths.ContainsKey(column.Index))
                {
                    column.Width = hiddenWidths[column.Index];
                    hiddenWidths.Remove(column.Index);
                }
            }
        }

        private void Save()
        {
            using (var dialog = new SaveFileDialog { Title = "Save " + title, Filter = Filter, FileName = title + ".txt", InitialDirectory = Folder })
            {
                if (dialog.ShowDialog() != DialogResult.OK)
                    return;
                lastFile = dialog.FileName;
            }
            File.WriteAllLines(lastFile, new[] { Line(ColumnNames()) }.Concat(list.Items.Cast<ListViewItem>().Select(i => Line(list.Columns.Cast<ColumnHeader>().Select(c => Cell(i, c.Index))))));
        }

        private void Load()
        {
            string file;
            using (var dialog = new OpenFileDialog { Title = "Load " + title, Filter = Filter, FileName = lastFile, InitialDirectory = Folder })
            {
                if (dialog.ShowDialog() != DialogResult.OK)
                    return;
                file = dialog.FileName;
            }
            string[] lines = File.ReadAllLines(file);
            if (lines.Length == 0 || lines[0] != Line(ColumnNames()))
            {
                MessageBox.Show(file + " holds no " + title + " rows.", title);
                return;
            }
            list.Items.Clear();
            foreach (string line in lines.Skip(1))
            {
                string[] cells = line.Split('\t');
                list.Items.Add(new ListViewItem(cells) { Tag = RowOf?.Invoke(cells) });
            }
            Arrange();
            Loaded?.Invoke();
        }

        private void Print()
        {
            using (var document = new PrintDocument { DocumentName = title })
            using (var font = new Font(FontFamily.GenericSansSerif, 9))
            {
                int next = 0;
                document.BeginPrint += (s, e) => next = 0;
                document.PrintPage += (s, e) => next = PrintPage(e, font, next);
                if (PrinterSettings.InstalledPrinters.Count > 0)
                {
                    using (var dialog = new PrintDialog { Document = document, UseEXDialog = true })
                        if (dialog.ShowDialog() == DialogResult.OK)
                            document.Print();
                }
                else
                {
                    using (var preview = new PrintPreviewDialog { Document = document, Text = "Print " + title })
                        preview.ShowDialog();
                }
            }
        }

        /// <summary>Draws the title, the shown columns' names and the rows from the one given that fit on the page; gives the next row.</summary>
        private int PrintPage(PrintPageEventArgs e, Font font, int next)
        {
            List<ColumnHeader> columns = list.Columns.Cast<ColumnHeader>().Where(c => c.Width > 0).OrderBy(c => c.DisplayIndex).ToList();
            float scale = e.MarginBounds.Width / (float)Math.Max(1, columns.Sum(c => c.Width)), height = font.GetHeight(e.Graphics), y = e.MarginBounds.Top;
            Action<Func<ColumnHeader, string>> printLine = text =>
            {
                float x = e.MarginBounds.Left;
                foreach (ColumnHeader column in columns)
                {
                    e.Graphics.DrawString(text(column), font, Brushes.Black, new RectangleF(x, y, column.Width * scale, height));
                    x += column.Width * scale;
                }
                y += height;
            };
            e.Graphics.DrawString(title, font, Brushes.Black, e.MarginBounds.Left, y);
            y += 2 * height;
            printLine(c => c.Text);
            for (; next < list.Items.Count && y + height <= e.MarginBounds.Bottom; next++)
                printLine(c => Cell(list.Items[next], c.Index));
            e.HasMorePages = next < list.Items.Count;
            return next;
        }

        private const string Filter = "Result files (*.txt)|*.txt|All files (*.*)|*.*";

        private static string Folder
        {
            get { return lastFile.Length > 0 ? Path.GetDirectoryName(lastFile) : Environment.GetFolderPath(Environment.SpecialFolder.Personal); }
        }

        private string[] ColumnNames()
        {
            return list.Columns.Cast<ColumnHeader>().Select(c => c.Text).ToArray();
        }

        private static string Line(IEnumerable<string> cells)
        {
            return string.Join("\t", cells.Select(c => c.Replace('\t', ' ').Replace('\r', ' ').Replace('\n', ' ')));
        }

        private static string Cell(ListViewItem item, int column)
        {
            return column < item.SubItems.Count ? item.SubItems[column].Text : "";
        }

        /// <summary>The order of two rows by a column's cells: by number where both are numbers, else by text.</summary>
        private sealed class CellOrder : IComparer<ListViewItem>
        {
            private readonly int column;

            public CellOrder(int column)
            {
                this.column = column;
            }

            public int Compare(ListViewItem x, ListViewItem y)
            {
                string a = Cell(x, column), b = Cell(y, column);
                return double.TryParse(a, out double m) && double.TryParse(b, out double n) ? m.CompareTo(n) : string.Compare(a, b, StringComparison.CurrentCultureIgnoreCase);
            }
        }
    }

    /// <summary>The window in which the user picks the fields (the list's columns): a list of them, OK and Cancel.</summary>
    internal sealed class FieldsWindow : Form
    {
        public FieldsWindow(string text, ListBox fields)
        {
            Text = text;
            ClientSize = new Size(240, 260);
            StartPosition = FormStartPosition.CenterScreen;
            fields.SetBounds(10, 10, 220, 205);
            var ok = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK, Left = 70, Top = 225, Width = 75 };
            var cancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 155, Top = 225, Width = 75 };
            Controls.AddRange(new Control[] { fields, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
        }
    }
}
