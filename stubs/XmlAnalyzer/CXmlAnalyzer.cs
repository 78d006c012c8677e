// Stand-in for the XML analyzer COM component of CodeSMART 2008 for VS 2005/2008 (BribeZo.CXmlAnalyzerClass, the
// "Code Commenting Analyzer"), which can't be had; ComStandIns (stubs/ole32) creates it for `new CXmlAnalyzerClass()`.
// Init makes its result pane, a tool window; Find analyses the active document as XML (a VB or C# document: each of its
// XML comment blocks) and lists each element (line, column, path, attributes), or the line and message where the text
// stops being well-formed. A right click on the
// pane asks for its menu (FindMenuPopupAsked, with the hit column's tag). ExecuteCommand browses
// to the selected row (raising SelectInCode), refreshes, clears and hides; the grid's own commands (sorting, fields,
// grouping, files, printing) are the shared ResultGrid's (stubs/ResultPane).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Xml;
using BribeZo;

namespace XmlAnalyzerStandIn
{
    [Guid("D8A1F769-DD5F-405E-9274-DFA654AD4F46"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CXmlAnalyzer : _CXmlAnalyzer, __CXmlAnalyzer_Event
    {
        private const int BrowseInCode = 1, Refresh = 4, Clear = 5, Hide = 13;

        private EnvDTE.DTE dte;
        private EnvDTE.Window window;
        private ResultsPane pane;

        public event __CXmlAnalyzer_SelectInCodeEventHandler SelectInCode;
        public event __CXmlAnalyzer_FindMenuPopupAskedEventHandler FindMenuPopupAsked;

        public void Init(ref EnvDTE.DTE DTEObject, ref EnvDTE.AddIn AddInObject, ref CyvaTor.CAppSettings AppSettingsObject_HKCU, ref CyvaTor.CAppSettings AppSettingsObject_HKLM, ref DAO.Workspace WorkspaceObject, ref DAO.Database TeamDB, ref DAO.Database PersonalDB, ref bool EmptyGrid)
        {
            dte = DTEObject;
            object control = null;
            window = ((EnvDTE80.Windows2)dte.Windows).CreateToolWindow2(AddInObject, typeof(ResultsPane).Assembly.Location, typeof(ResultsPane).FullName,
                "Code Commenting Analyzer - by CodeSMART", "{" + typeof(ResultsPane).GUID.ToString().ToUpper() + "}", ref control);
            pane = (ResultsPane)control;
            pane.Rows.DoubleClick += (sender, e) => { int command = BrowseInCode; ExecuteCommand(ref command); };
            // A right click asks for the result pane's menu with the hit column's tag: C and the column offer grouping
            // by it, R and the grouped column ungrouping.
            pane.Rows.MouseUp += (sender, e) =>
            {
                if (e.Button != MouseButtons.Right)
                    return;
                ListViewHitTestInfo hit = pane.Rows.HitTest(e.Location);
                var hitTest = hit.Item != null ? GridEX20.jgexHitTestConstants.jgexHTCell : GridEX20.jgexHitTestConstants.jgexHTBackGround;
                bool docked = !window.IsFloating, groupByBoxVisible = pane.Results.GroupByBoxVisible, isRowSelected = pane.Rows.SelectedItems.Count > 0, canRefresh = true;
                int rowCount = pane.Rows.Items.Count;
                string info = pane.Results.HitInfo(e.Location);
                FindMenuPopupAsked?.Invoke(ref hitTest, ref docked, ref groupByBoxVisible, ref rowCount, ref isRowSelected, ref canRefresh, ref info);
            };
        }

        public void Shutdown()
        {
            if (window != null)
                window.Close(EnvDTE.vsSaveChanges.vsSaveChangesNo);
            window = null;
            pane = null;
        }

        public void ExecuteCommand(ref int CommandID)
        {
            switch (CommandID)
            {
                case BrowseInCode:
                    if (pane.Rows.SelectedItems.Count > 0 && dte.ActiveDocument != null)
                    {
                        int line = int.Parse(pane.Rows.SelectedItems[0].SubItems[0].Text);
                        ((EnvDTE.TextSelection)dte.ActiveDocument.Selection).GotoLine(line, false);
                        SelectInCode?.Invoke(line);
                    }
                    break;
                case Refresh:
                    Find();
                    break;
                case Clear:
                    pane.Rows.Items.Clear();
                    break;
                case Hide:
                    window.Visible = false;
                    break;
                default:
                    pane.Results.Execute(CommandID);
                    break;
            }
        }

        public void ShowResults()
        {
            window.Visible = true;
        }

        public EnvDTE.Window WindowObject()
        {
            return window;
        }

        /// <summary>
        /// Lists the active document's elements; a text that isn't well-formed XML ends the list with a row
        /// holding the line, column and message of the error. A VB or C# document's XML comment blocks (its runs of
        /// ''' or /// lines) are read each on its own, the markers blanked, so the rows keep the document's lines and
        /// columns and a malformed block gives its error row while the others are still listed.
        /// </summary>
        public void Find()
        {
            pane.Rows.Items.Clear();
            if (dte.ActiveDocument == null)
                return;
            var document = (EnvDTE.TextDocument)dte.ActiveDocument.Object("TextDocument");
            string text = document.StartPoint.CreateEditPoint().GetText(document.EndPoint);
            string extension = Path.GetExtension(dte.ActiveDocument.FullName).ToLowerInvariant();
            string marker = extension == ".vb" ? "'''" : extension == ".cs" ? "///" : null;
            if (marker == null)
                List(text, ConformanceLevel.Document);
            else
            {
                string[] lines = text.Split('\n');
                for (int i = 0; i < lines.Length; i++)
                {
                    if (!lines[i].TrimStart().StartsWith(marker))
                        continue;
                    var block = new StringBuilder(new string('\n', i));
                    for (; i < lines.Length && lines[i].TrimStart().StartsWith(marker); i++)
                    {
                        int at = lines[i].IndexOf(marker) + marker.Length;
                        block.Append(' ', at).Append(lines[i].Substring(at).TrimEnd('\r')).Append('\n');
                    }
                    List(block.ToString(), ConformanceLevel.Fragment);
                }
            }
            pane.Results.Arrange();
            window.Visible = true;
        }

        private void List(string text, ConformanceLevel conformance)
        {
            var path = new Stack<string>();
            try
            {
                using (var reader = XmlReader.Create(new StringReader(text), new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore, ConformanceLevel = conformance }))
                {
                    var info = (IXmlLineInfo)reader;
                    while (reader.Read())
                    {
                        if (reader.NodeType == XmlNodeType.EndElement)
                            path.Pop();
                        if (reader.NodeType != XmlNodeType.Element)
                            continue;
                        int line = info.LineNumber, column = info.LinePosition;
                        path.Push(reader.Name);
                        string elementPath = "/" + string.Join("/", path.Reverse());
                        var attributes = new List<string>();
                        for (bool more = reader.MoveToFirstAttribute(); more; more = reader.MoveToNextAttribute())
                            attributes.Add(reader.Name + "=" + reader.Value);
                        reader.MoveToElement();
                        if (reader.IsEmptyElement)
                            path.Pop();
                        Add(line, column, elementPath, string.Join("; ", attributes));
                    }
                }
            }
            catch (XmlException ex)
            {
                Add(ex.LineNumber, ex.LinePosition, "(error)", ex.Message);
            }
        }

        private void Add(int line, int column, string element, string detail)
        {
            pane.Rows.Items.Add(new ListViewItem(new[] { line.ToString(), column.ToString(), element, detail }));
        }
    }

    /// <summary>
    /// The result pane: one row an element (line, column, element path, attributes).
    /// </summary>
    [Guid("6E2B7C41-3F9A-4D85-A1C3-52D8E0B7F964")]
    public sealed class ResultsPane : UserControl
    {
        public readonly ListView Rows = new ListView { Name = "lvwResults", View = View.Details, FullRowSelect = true, MultiSelect = false, Dock = DockStyle.Fill };
        public readonly ResultPaneStandIn.ResultGrid Results;

        public ResultsPane()
        {
            foreach (string column in new[] { "Line", "Column", "Element", "Attributes" })
                Rows.Columns.Add(column, 100);
            Controls.Add(Rows);
            Results = new ResultPaneStandIn.ResultGrid(Rows, "Code Commenting Analyzer");
        }
    }
}
