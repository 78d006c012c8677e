// Stand-in for the 2K5 edition's error handling COM component (AxCsEHNet2K5.CEHClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CEH`. On the active document (VB or C#) it encloses the selected
// lines in a 'Try...Catch' scheme of the team database's EHTemplates (the language's default one, or one chosen in
// a plain window when asked), all of them in one block or each line in its own; it numbers the code lines of the
// VB member at the caret (of every member of the document when the caret is in none), 10, 20, ... as labels at
// the start of the line, and takes such numbers out again. An empty selection, a document in another language and
// a database without a scheme change nothing and say why on the status bar. Plain windows stand for the bulk
// inserter's and remover's (the scope, and the scheme to insert) and for the templates manager (the schemes of a
// language: header, footer and default changed, schemes added, saved on OK). Iterative (custom) code: in the same
// bulk window, an item of the code library (the table CodeLibrary of the personal database, see stubs/CodeLibrary)
// and a scope are chosen; the item's code, its parameters filled for each member, goes at the start of the body of
// every member in the scope, and the remover takes it out again where it stands there. The flag of InsertCC changes
// nothing: every caller's command opens that window. The tracing subsystem is not rebuilt and throws
// NotImplementedException.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using AxCsEHNet2K5;
using EnvDTE;

namespace EHNet2K5StandIn
{
    [Guid("7B1D4F62-93C8-4E1A-A6F3-2C58D0E4B917"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CEH : _CEH
    {
        // A line that takes no label: a block's other parts and ends, a directive, a comment, an attribute.
        private static readonly Regex NoLabel = new Regex(@"^(case|else|elseif|catch|finally|end|next|loop|wend|#|'|rem\b|<)", RegexOptions.IgnoreCase);
        private static readonly Regex LineNumber = new Regex(@"^\d+:?(?=\s|$)");

        private DTE dte;
        private DAO.Database dbTeam;
        private DAO.Database dbCode;

        public void Init(DTE DteObject, AddIn AddinObject, CyvaTor.CAppSettings AppSettingsObject_HKCU, CyvaTor.CAppSettings AppSettingsObject_HKLM, DAO.Database DbCode, DAO.Database DbTeam)
        {
            dte = DteObject;
            dbTeam = DbTeam;
            dbCode = DbCode;
        }

        public void Shutdown()
        {
            dte = null;
            dbTeam = null;
            dbCode = null;
        }

        public void EncloseSelectionInTryCatchEx(bool ShowDialog) => Enclose(ShowDialog, false);

        public void EncloseEachLineInTryCatch(bool ShowDialog) => Enclose(ShowDialog, true);

        private void Enclose(bool showDialog, bool eachLine)
        {
            TextSelection selection = dte.ActiveDocument?.Selection as TextSelection;
            int language = LanguageId();
            if (selection == null || language == 0)
            {
                dte.StatusBar.Text = "'Try...Catch' blocks can be inserted only in Visual Basic or C# code.";
                return;
            }
            if (selection.IsEmpty)
            {
                dte.StatusBar.Text = "Select the code to enclose in 'Try...Catch' first.";
                return;
            }
            List<string[]> schemes = Schemes(language);
            string[] scheme = showDialog ? Choose(schemes) : schemes.FirstOrDefault(s => s[3] == "True") ?? schemes.FirstOrDefault();
            if (scheme == null)
            {
                if (!showDialog)
                    dte.StatusBar.Text = "There is no 'Try...Catch' scheme for this language.";
                return;
            }
            int first = selection.TopPoint.Line, last = selection.BottomPoint.Line;
            if (last > first && selection.BottomPoint.LineCharOffset == 1)
                last--;
            EditPoint start = selection.Parent.CreateEditPoint();
            start.MoveToLineAndOffset(first, 1);
            EditPoint end = start.CreateEditPoint();
            end.MoveToLineAndOffset(last, 1);
            end.EndOfLine();
            string[] lines = start.GetText(end).Replace("\r\n", "\n").Split('\n');
            string newLine = Environment.NewLine, header = scheme[1].Replace("\r\n", "\n").Replace("\n", newLine), footer = scheme[2].Replace("\r\n", "\n").Replace("\n", newLine);
            var text = new StringBuilder();
            if (eachLine)
            {
                foreach (string line in lines)
                    text.Append(line.Trim().Length == 0 ? line + newLine : header + newLine + line + newLine + footer + newLine);
            }
            else
                text.Append(header + newLine + string.Join(newLine, lines) + newLine + footer + newLine);
            dte.UndoContext.Open("Enclose in 'Try...Catch'", false);
            try
            {
                string result = text.ToString(0, text.Length - newLine.Length);
                start.ReplaceText(end, result, (int)vsEPReplaceTextOptions.vsEPReplaceTextKeepMarkers);
                start.MoveToLineAndOffset(first, 1);
                EditPoint to = start.CreateEditPoint();
                to.MoveToLineAndOffset(first + result.Split('\n').Length - 1, 1);
                start.SmartFormat(to);
            }
            finally
            {
                dte.UndoContext.Close();
            }
        }

        /// <summary>The team database's language number of the active document: 1 Visual Basic, 2 Visual C#, else 0.</summary>
        private int LanguageId()
        {
            switch (dte.ActiveDocument?.Language)
            {
                case "Basic": return 1;
                case "CSharp": return 2;
                default: return 0;
            }
        }

        /// <summary>The language's schemes: name, header, footer and whether it is the default.</summary>
        private List<string[]> Schemes(int language)
        {
            var schemes = new List<string[]>();
            DAO.Recordset rs = dbTeam.OpenRecordset("EHTemplates", DAO.RecordsetTypeEnum.dbOpenTable);
            for (; !rs.EOF; rs.MoveNext())
            {
                if (Convert.ToInt32(rs.Fields["CategID"].Value) == language)
                    schemes.Add(new[] { Convert.ToString(rs.Fields["Name"].Value), Convert.ToString(rs.Fields["Header"].Value), Convert.ToString(rs.Fields["Footer"].Value), Convert.ToBoolean(rs.Fields["Default"].Value).ToString() });
            }
            rs.Close();
            return schemes;
        }

        /// <summary>A plain window that lists the schemes; OK gives the one chosen, Cancel none.</summary>
        private static string[] Choose(List<string[]> schemes)
        {
            using (var form = new Form { Name = "FChooseScheme", Text = "Choose the 'Try...Catch' Scheme", Width = 320, Height = 240, FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterScreen })
            {
                var list = new ListBox { Name = "lstSchemes", Dock = DockStyle.Top, Height = 150 };
                list.Items.AddRange(schemes.Select(s => (object)s[0]).ToArray());
                list.SelectedIndex = schemes.FindIndex(s => s[3] == "True");
                var ok = new Button { Name = "cmdOK", Text = "OK", DialogResult = DialogResult.OK, Top = 165, Left = 130 };
                var cancel = new Button { Name = "cmdCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Top = 165, Left = 215 };
                form.Controls.AddRange(new Control[] { list, ok, cancel });
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                return form.ShowDialog() == DialogResult.OK && list.SelectedIndex >= 0 ? schemes[list.SelectedIndex] : null;
            }
        }

        public void InsertLNUnattended(int Unattended) => Number(true);

        public void RemoveLNUnattended(int Unattended) => Number(false);

        /// <summary>Numbers (or takes the numbers out of) the body lines of the VB member at the caret, else of every member.</summary>
        private void Number(bool insert)
        {
            TextDocument document = dte.ActiveDocument?.Object("TextDocument") as TextDocument;
            if (document == null || dte.ActiveDocument.Language != "Basic")
            {
                dte.StatusBar.Text = "Line numbers can be used only in Visual Basic code.";
                return;
            }
            CodeElement atCaret = document.Selection.ActivePoint.get_CodeElement(vsCMElement.vsCMElementFunction);
            var functions = new List<CodeFunction>();
            if (atCaret != null)
                functions.Add((CodeFunction)atCaret);
            else
                Collect(dte.ActiveDocument.ProjectItem.FileCodeModel.CodeElements, functions);
            dte.UndoContext.Open(insert ? "Insert line numbers" : "Remove line numbers", false);
            try
            {
                // From the last member up, so that no change moves a member still to be done.
                foreach (CodeFunction function in functions.OrderByDescending(f => f.StartPoint.Line))
                    NumberBody(function, insert);
            }
            finally
            {
                dte.UndoContext.Close();
            }
        }

        private static void Collect(CodeElements elements, List<CodeFunction> functions)
        {
            foreach (CodeElement element in elements)
            {
                if (element.Kind == vsCMElement.vsCMElementFunction)
                    functions.Add((CodeFunction)element);
                else if (element.Kind == vsCMElement.vsCMElementProperty)
                {
                    foreach (CodeFunction accessor in new[] { ((CodeProperty)element).Getter, ((CodeProperty)element).Setter })
                        if (accessor != null)
                            functions.Add(accessor);
                }
                else if (element.Kind == vsCMElement.vsCMElementNamespace || element.Kind == vsCMElement.vsCMElementClass || element.Kind == vsCMElement.vsCMElementModule || element.Kind == vsCMElement.vsCMElementStruct)
                    Collect(element.Children, functions);
            }
        }

        private static void NumberBody(CodeFunction function, bool insert)
        {
            int first = function.GetStartPoint(vsCMPart.vsCMPartBody).Line, last = function.GetEndPoint(vsCMPart.vsCMPartBody).Line;
            EditPoint point = function.GetStartPoint(vsCMPart.vsCMPartBody).CreateEditPoint();
            int number = 0;
            bool continued = false;
            for (int line = first; line < last; line++)
            {
                point.MoveToLineAndOffset(line, 1);
                string text = point.GetLines(line, line + 1), code = text.Trim();
                if (insert)
                {
                    if (code.Length > 0 && !continued && !NoLabel.IsMatch(code) && !LineNumber.IsMatch(code))
                        point.Insert((number += 10) + ":");
                    continued = code.EndsWith(" _");
                }
                else if (LineNumber.IsMatch(text))
                    point.Delete(LineNumber.Match(text).Length);
            }
        }

        /// <summary>The bulk inserter's window: the scope and the scheme (of the active document's language) to insert.</summary>
        public TCBulkRet GetBulkInserterData(string SchemeName) => BulkWindow("Insert 'Try...Catch' Member Blocks", Schemes(LanguageId()), SchemeName);

        /// <summary>The bulk remover's window: the scope to remove the blocks from.</summary>
        public TCBulkRet GetBulkRemoverData() => BulkWindow("Remove 'Try...Catch' Member Blocks", null, null);

        // The scopes as the bulk processor numbers them.
        private static readonly KeyValuePair<string, short>[] Scopes =
        {
            new KeyValuePair<string, short>("Current member", 0), new KeyValuePair<string, short>("Current class", 5),
            new KeyValuePair<string, short>("Current document", 1), new KeyValuePair<string, short>("Current project", 3),
            new KeyValuePair<string, short>("Entire solution", 4)
        };

        /// <summary>A plain window of the scopes (and the schemes, when given); Cancel gives the scope -1.</summary>
        private TCBulkRet BulkWindow(string title, List<string[]> schemes, string schemeName)
        {
            var result = new TCBulkRet { Scope = -1, Scheme = "", Header = "", Footer = "" };
            using (var form = new Form { Name = "FBulkTryCatch", Text = title, Width = 360, Height = schemes == null ? 230 : 360, FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterScreen })
            {
                var scope = new ComboBox { Name = "cboScope", DropDownStyle = ComboBoxStyle.DropDownList, Top = 10, Left = 10, Width = 320 };
                scope.Items.AddRange(Scopes.Select(p => (object)p.Key).ToArray());
                scope.SelectedIndex = dte.ActiveDocument == null ? 3 : 0;
                var list = new ListBox { Name = "lstSchemes", Top = 45, Left = 10, Width = 320, Height = 200, Visible = schemes != null };
                if (schemes != null)
                {
                    list.Items.AddRange(schemes.Select(p => (object)p[0]).ToArray());
                    int named = schemes.FindIndex(p => string.Equals(p[0], schemeName, StringComparison.OrdinalIgnoreCase));
                    list.SelectedIndex = named >= 0 ? named : schemes.FindIndex(p => p[3] == "True");
                }
                int top = schemes == null ? 60 : 260;
                var ok = new Button { Name = "cmdOK", Text = "OK", DialogResult = DialogResult.OK, Top = top, Left = 170 };
                var cancel = new Button { Name = "cmdCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Top = top, Left = 255 };
                form.Controls.AddRange(new Control[] { scope, list, ok, cancel });
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                if (form.ShowDialog() != DialogResult.OK || (schemes != null && list.SelectedIndex < 0))
                    return result;
                result.Scope = Scopes[scope.SelectedIndex].Value;
                if (schemes != null)
                {
                    string[] scheme = schemes[list.SelectedIndex];
                    result.Scheme = scheme[0];
                    result.Header = scheme[1];
                    result.Footer = scheme[2];
                }
            }
            return result;
        }

        /// <summary>
        /// The templates manager: the schemes of a language, whose header, footer and default flag can be changed and to
        /// which a scheme can be added; OK writes them to the team database.
        /// </summary>
        public void ShowTryCatchManager()
        {
            var schemes = new List<object[]>();
            DAO.Recordset rs = dbTeam.OpenRecordset("EHTemplates", DAO.RecordsetTypeEnum.dbOpenTable);
            for (; !rs.EOF; rs.MoveNext())
                schemes.Add(new object[] { Convert.ToInt32(rs.Fields["CategID"].Value), Convert.ToString(rs.Fields["Name"].Value), Convert.ToString(rs.Fields["Header"].Value), Convert.ToString(rs.Fields["Footer"].Value), Convert.ToBoolean(rs.Fields["Default"].Value), false });
            rs.Close();
            int count = schemes.Count;
            using (var form = new Form { Name = "FTryCatchTemplates", Text = "'Try...Catch' Templates Manager", Width = 520, Height = 420, FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterScreen })
            {
                var language = new ComboBox { Name = "cboLanguage", DropDownStyle = ComboBoxStyle.DropDownList, Top = 10, Left = 10, Width = 150 };
                language.Items.AddRange(new object[] { "Visual Basic", "Visual C#" });
                var list = new ListBox { Name = "lstSchemes", Top = 45, Left = 10, Width = 150, Height = 280 };
                var header = new TextBox { Name = "txtHeader", Multiline = true, Top = 10, Left = 175, Width = 320, Height = 130 };
                var footer = new TextBox { Name = "txtFooter", Multiline = true, Top = 150, Left = 175, Width = 320, Height = 150 };
                var isDefault = new CheckBox { Name = "chkDefault", Text = "Default scheme", Top = 305, Left = 175, Width = 150 };
                var name = new TextBox { Name = "txtNewName", Top = 340, Left = 10, Width = 150 };
                var add = new Button { Name = "cmdNew", Text = "New", Top = 338, Left = 175 };
                var ok = new Button { Name = "cmdOK", Text = "OK", DialogResult = DialogResult.OK, Top = 338, Left = 335 };
                var cancel = new Button { Name = "cmdCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Top = 338, Left = 420 };
                Func<List<object[]>> shown = () => schemes.Where(p => (int)p[0] == language.SelectedIndex + 1).ToList();
                object[] current = null;
                language.SelectedIndexChanged += (o, e) => { list.Items.Clear(); list.Items.AddRange(shown().Select(p => p[1]).ToArray()); list.SelectedIndex = list.Items.Count > 0 ? 0 : -1; };
                list.SelectedIndexChanged += (o, e) =>
                {
                    current = list.SelectedIndex < 0 ? null : shown()[list.SelectedIndex];
                    header.Text = current == null ? "" : (string)current[2];
                    footer.Text = current == null ? "" : (string)current[3];
                    isDefault.Checked = current != null && (bool)current[4];
                };
                header.TextChanged += (o, e) => { if (current != null) { current[2] = header.Text; current[5] = true; } };
                footer.TextChanged += (o, e) => { if (current != null) { current[3] = footer.Text; current[5] = true; } };
                isDefault.CheckedChanged += (o, e) =>
                {
                    if (current == null || (bool)current[4] == isDefault.Checked) return;
                    // One default a language: the one checked takes it from the others.
                    foreach (object[] p in shown().Where(p => isDefault.Checked && (bool)p[4]))
                    {
                        p[4] = false;
                        p[5] = true;
                    }
                    current[4] = isDefault.Checked;
                    current[5] = true;
                };
                add.Click += (o, e) =>
                {
                    string text = name.Text.Trim();
                    if (text.Length == 0 || shown().Any(p => string.Equals((string)p[1], text, StringComparison.OrdinalIgnoreCase)))
                        return;
                    schemes.Add(new object[] { language.SelectedIndex + 1, text, "", "", false, true });
                    list.Items.Add(text);
                    list.SelectedIndex = list.Items.Count - 1;
                };
                form.Controls.AddRange(new Control[] { language, list, header, footer, isDefault, name, add, ok, cancel });
                form.CancelButton = cancel;
                language.SelectedIndex = LanguageId() == 2 ? 1 : 0;
                if (form.ShowDialog() != DialogResult.OK)
                    return;
            }
            rs = dbTeam.OpenRecordset("EHTemplates", DAO.RecordsetTypeEnum.dbOpenTable);
            for (int i = 0; i < schemes.Count; i++, rs.MoveNext())
            {
                if (!(bool)schemes[i][5])
                    continue;
                if (i < count)
                    rs.Edit();
                else
                {
                    rs.AddNew();
                    rs.Fields["CategID"].Value = schemes[i][0];
                    rs.Fields["Name"].Value = schemes[i][1];
                }
                rs.Fields["Header"].Value = schemes[i][2];
                rs.Fields["Footer"].Value = schemes[i][3];
                rs.Fields["Default"].Value = schemes[i][4];
                rs.Update();
            }
            rs.Close();
        }

        /// <summary>
        /// The 'Insert Iterative Code' window: the code library's items (NodeKey's, an ItemID, chosen first) and the scope;
        /// OK puts the item's code, its parameters filled, at the start of the body of each member in the scope.
        /// </summary>
        public void InsertCC(int Unattended, string NodeKey) => IterativeCode(true, NodeKey);

        /// <summary>The 'Remove Iterative Code' window: OK takes the chosen item's code out of the start of each member's body.</summary>
        public void RemoveCC() => IterativeCode(false, "");

        private void IterativeCode(bool insert, string nodeKey)
        {
            List<string[]> items = LibraryItems(nodeKey);
            if (items.Count == 0)
            {
                dte.StatusBar.Text = "The code library holds no code item.";
                return;
            }
            TCBulkRet chosen = BulkWindow(insert ? "Insert Iterative Code" : "Remove Iterative Code", items, null);
            if (chosen.Scope == -1)
                return;
            var parser = new SuppLibrary2K5StandIn.CParamParser();
            parser.Init(ref dte);
            int count = 0;
            dte.UndoContext.Open(chosen.Scheme + (insert ? " inserted" : " removed"), false);
            try
            {
                // From the last member up, so that no change moves a member still to be done.
                foreach (CodeFunction function in Members(chosen.Scope).OrderByDescending(f => f.StartPoint.Line))
                {
                    EditPoint body;
                    try { body = function.GetStartPoint(vsCMPart.vsCMPartBody).CreateEditPoint(); }
                    catch (COMException) { continue; } // a member without a body
                    string code = chosen.Header;
                    CodeFunction member = function;
                    bool ignore = true;
                    string[] lines = parser.ParseCodeFunction(ref code, ref member, ref ignore, ref ignore).Replace("\r\n", "\n").TrimEnd('\n').Split('\n');
                    if (insert)
                    {
                        string header = function.StartPoint.CreateEditPoint().GetLines(function.StartPoint.Line, function.StartPoint.Line + 1);
                        string indent = header.Substring(0, header.Length - header.TrimStart().Length) + "    ";
                        // The document's line break: the one before the body.
                        EditPoint lineEnd = body.CreateEditPoint();
                        lineEnd.LineUp(1);
                        lineEnd.EndOfLine();
                        string newLine = lineEnd.GetText(body).EndsWith("\r\n") ? "\r\n" : "\n";
                        body.Insert(string.Concat(lines.Select(l => (l.Trim().Length == 0 ? "" : indent + l.TrimEnd()) + newLine)));
                    }
                    else
                    {
                        EditPoint end = body.CreateEditPoint();
                        end.LineDown(lines.Length);
                        if (!body.GetText(end).Replace("\r\n", "\n").TrimEnd('\n').Split('\n').Select(l => l.Trim()).SequenceEqual(lines.Select(l => l.Trim())))
                            continue;
                        body.Delete(end);
                    }
                    count++;
                }
            }
            finally
            {
                dte.UndoContext.Close();
            }
            dte.StatusBar.Text = string.Format("Iterative code '{0}' {1} {2} member(s).", chosen.Scheme, insert ? "inserted in" : "removed from", count);
        }

        /// <summary>
        /// The code library's items that hold code (its personal database's table CodeLibrary), as the bulk window lists
        /// schemes: name, code, ItemID, and "True" for the one chosen first (NodeKey's, else the first).
        /// </summary>
        private List<string[]> LibraryItems(string nodeKey)
        {
            var items = new List<string[]>();
            try
            {
                dbCode.TableDefs["CodeLibrary"].ToString();
            }
            catch (COMException)
            {
                return items;
            }
            DAO.Recordset rs = dbCode.OpenRecordset("CodeLibrary", DAO.RecordsetTypeEnum.dbOpenTable);
            for (; !rs.EOF; rs.MoveNext())
            {
                if (rs.Fields["Code"].Value is string code)
                    items.Add(new[] { Convert.ToString(rs.Fields["Name"].Value), code, Convert.ToString(rs.Fields["ItemID"].Value), "" });
            }
            rs.Close();
            if (items.Count > 0)
                (items.Find(i => i[2] == nodeKey) ?? items[0])[3] = "True";
            return items;
        }

        /// <summary>
        /// The functions and property accessors of a scope as the bulk windows number it: 0 the member at the caret, 5 its
        /// class, 1 the active document, 3 its project (the solution where no document is active), 4 the solution.
        /// </summary>
        private List<CodeFunction> Members(short scope)
        {
            var functions = new List<CodeFunction>();
            Document document = dte.ActiveDocument;
            if (scope == 0 || scope == 5)
            {
                CodeElement element = (document?.Selection as TextSelection)?.ActivePoint.get_CodeElement(scope == 0 ? vsCMElement.vsCMElementFunction : vsCMElement.vsCMElementClass);
                if (element != null && scope == 0)
                    functions.Add((CodeFunction)element);
                else if (element != null)
                    Collect(element.Children, functions);
            }
            else if (scope == 1)
            {
                if (document?.ProjectItem?.FileCodeModel != null)
                    Collect(document.ProjectItem.FileCodeModel.CodeElements, functions);
            }
            else
            {
                foreach (Project project in scope == 3 && document != null ? new[] { document.ProjectItem.ContainingProject } : dte.Solution.Projects.Cast<Project>())
                    CollectItems(project.ProjectItems, functions);
            }
            return functions;
        }

        private static void CollectItems(ProjectItems items, List<CodeFunction> functions)
        {
            foreach (ProjectItem item in items)
            {
                if (item.FileCodeModel != null)
                    Collect(item.FileCodeModel.CodeElements, functions);
                if (item.ProjectItems != null)
                    CollectItems(item.ProjectItems, functions);
            }
        }

        public void InsertTracing() => throw new NotImplementedException();
        public void RemoveTracing() => throw new NotImplementedException();
    }
}
