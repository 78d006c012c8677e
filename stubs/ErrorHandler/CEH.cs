// Stand-in for the product's error handling COM component (AxCsEHNet10.CEHClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New AxCsEHNet10.CEH`. It works on the active document of the IDE
// it is handed, with the try..catch templates of the team database (EHTemplates, per language of Languages
// that SupportsEH): it encloses the selected lines (or each of them) in a template, indented one level inside
// it, with the template's {Name} parameters filled for the member there; it numbers the statement lines of a
// Visual Basic document's members (10, 20, ... in each) and removes those numbers. Its windows are plain:
// a list of the language's templates to choose from, the scope and scheme of a bulk run, and the templates
// manager (a template's header and footer, saved on OK). Custom code (InsertCC, RemoveCC) is handed on to the 2K5
// component's stand-in (stubs/EHNet2K5), which inserts a code library item in the members of a scope and removes it.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using AxCsEHNet10;
using EnvDTE;

namespace ErrorHandlerStandIn
{
    [Guid("A47C3E92-1B6D-4F08-8D25-C9E0B3F716A4"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CEH : _CEH
    {
        private const string Indent = "    ";

        // Lines that can't carry a line number: they continue or close a block.
        private static readonly Regex Unnumbered = new Regex(@"^(Case|Catch|Else|ElseIf|End|Finally|Loop|Next|Wend|#)\b", RegexOptions.IgnoreCase);
        private static readonly Regex LineNumber = new Regex(@"^(\s*)\d+: ?");

        private EnvDTE80.DTE2 dte;
        private DAO.Database dbTeam;
        private DAO.Database dbCode;

        private sealed class Template
        {
            public string Name, Header, Footer;
            public bool Default;
            public override string ToString() { return Name; }
        }

        public void Init(EnvDTE80.DTE2 DTEObject, AddIn AddinObject, DraraRen._CAppSettings AppSettings_HKCU, DraraRen._CAppSettings AppSettings_HKLM, DAO.Database DbCode, DAO.Database DbTeam)
        {
            dte = DTEObject;
            dbTeam = DbTeam;
            dbCode = DbCode;
        }

        public void Shutdown()
        {
            dte = null;
            dbTeam = null;
            dbCode = null;
        }

        public void EncloseSelectionInTryCatchEx(bool ShowDialog)
        {
            Enclose(ShowDialog, false);
        }

        public void EncloseEachLineInTryCatch(bool ShowDialog)
        {
            Enclose(ShowDialog, true);
        }

        public void InsertLNUnattended(int Mode)
        {
            NumberLines(true);
        }

        public void RemoveLNUnattended(int Mode)
        {
            NumberLines(false);
        }

        public void InsertCC(bool ShowDialog, string NodeKey)
        {
            IterativeCode().InsertCC(ShowDialog ? 0 : 1, NodeKey);
        }

        public void RemoveCC()
        {
            IterativeCode().RemoveCC();
        }

        // The 2K5 component's stand-in does the iterative code's work, over the same IDE and databases.
        private EHNet2K5StandIn.CEH IterativeCode()
        {
            var eh = new EHNet2K5StandIn.CEH();
            eh.Init(dte, null, null, null, dbCode, dbTeam);
            return eh;
        }

        /// <summary>The scope (-1 on Cancel) and the scheme chosen for a bulk insertion, SchemeName chosen first.</summary>
        public TCBulkRet GetBulkInserterData(string SchemeName)
        {
            return AskScope("Insert 'Try...Catch' Member Block(s)", Templates(LanguageId(dte.ActiveDocument)), SchemeName);
        }

        public TCBulkRet GetBulkRemoverData()
        {
            return AskScope("Remove 'Try...Catch' Member Block(s)", null, null);
        }

        /// <summary>Shows the templates of both languages; OK saves the header and footer of each one changed.</summary>
        public void ShowTryCatchManager()
        {
            var templates = Templates(1).Concat(Templates(2)).ToList();
            using (var form = NewForm("'Try...Catch' Templates Manager"))
            {
                var list = new ListBox { Name = "lstTemplates", Dock = DockStyle.Left, Width = 150, DataSource = templates };
                var header = new TextBox { Name = "txtHeader", Multiline = true, Dock = DockStyle.Top, Height = 90 };
                var footer = new TextBox { Name = "txtFooter", Multiline = true, Dock = DockStyle.Fill };
                Template shown = null;
                EventHandler keep = (s, e) =>
                {
                    if (shown != null) { shown.Header = header.Text; shown.Footer = footer.Text; }
                    shown = list.SelectedItem as Template;
                    header.Text = shown?.Header ?? "";
                    footer.Text = shown?.Footer ?? "";
                };
                list.SelectedIndexChanged += keep;
                form.Controls.Add(footer);
                form.Controls.Add(header);
                form.Controls.Add(list);
                form.Shown += keep;
                if (form.ShowDialog() != DialogResult.OK)
                    return;
                keep(null, null);
            }
            DAO.Recordset rs = dbTeam.OpenRecordset("EHTemplates", DAO.RecordsetTypeEnum.dbOpenTable);
            for (int i = 0; !rs.EOF; rs.MoveNext(), i++)
            {
                Template t = templates[i];
                if (Equals(rs.Fields["Header"].Value, t.Header) && Equals(rs.Fields["Footer"].Value, t.Footer))
                    continue;
                rs.Edit();
                rs.Fields["Header"].Value = t.Header;
                rs.Fields["Footer"].Value = t.Footer;
                rs.Update();
            }
            rs.Close();
        }

        private void Enclose(bool showDialog, bool eachLine)
        {
            Document doc = dte.ActiveDocument;
            List<Template> templates = Templates(LanguageId(doc));
            if (templates.Count == 0)
                return;
            Template template = templates.FirstOrDefault(t => t.Default) ?? templates[0];
            if (showDialog && (template = Choose(templates, template)) == null)
                return;

            TextDocument td = (TextDocument)doc.Object("TextDocument");
            TextSelection selection = td.Selection;
            int first = selection.TopPoint.Line, last = selection.BottomPoint.Line;
            if (last > first && selection.BottomPoint.LineCharOffset == 1)
                last--;
            EditPoint start = td.CreateEditPoint(null);
            start.MoveToLineAndOffset(first, 1);
            EditPoint end = start.CreateEditPoint();
            end.MoveToLineAndOffset(last, 1);
            end.EndOfLine();
            string newLine = start.GetText(td.EndPoint).Contains("\r\n") ? "\r\n" : "\n";
            string[] lines = start.GetText(end).Split(new[] { newLine }, StringSplitOptions.None);

            string header = Fill(template.Header, start), footer = Fill(template.Footer, start);
            var result = new List<string>();
            if (eachLine)
            {
                foreach (string line in lines)
                {
                    if (line.Trim().Length == 0)
                        result.Add(line);
                    else
                        result.AddRange(Wrap(new[] { line }, header, footer));
                }
            }
            else
            {
                result.AddRange(Wrap(lines, header, footer));
            }

            bool undo = !dte.UndoContext.IsOpen;
            if (undo)
                dte.UndoContext.Open("Enclose in 'Try...Catch'", false);
            start.ReplaceText(end, string.Join(newLine, result), 0);
            if (undo)
                dte.UndoContext.Close();
        }

        // The lines inside the template, one level deeper than the first of them that holds code.
        private static IEnumerable<string> Wrap(string[] lines, string header, string footer)
        {
            string code = lines.FirstOrDefault(l => l.Trim().Length > 0) ?? "";
            string indent = code.Substring(0, code.Length - code.TrimStart().Length);
            foreach (string line in Split(header))
                yield return indent + line;
            foreach (string line in lines)
                yield return line.Trim().Length == 0 ? line : Indent + line;
            foreach (string line in Split(footer))
                yield return indent + line;
        }

        private static string[] Split(string text)
        {
            return (text ?? "").Replace("\r\n", "\n").Split('\n');
        }

        // The template with its parameters filled for the member (and class) at the point.
        private string Fill(string code, EditPoint point)
        {
            var parser = new DraraRenStandIn.ParamParser();
            parser.Init(ref dte);
            CodeElement member = null, type = null;
            try { member = point.get_CodeElement(vsCMElement.vsCMElementFunction); } catch (Exception) { }
            try { type = point.get_CodeElement(vsCMElement.vsCMElementClass); } catch (Exception) { }
            return parser.Parse(code, dte.ActiveDocument.ProjectItem, type?.Name ?? "", member?.Name ?? "");
        }

        private void NumberLines(bool insert)
        {
            Document doc = dte.ActiveDocument;
            if (doc == null || doc.Language != "Basic")
                return;
            TextDocument td = (TextDocument)doc.Object("TextDocument");
            foreach (CodeFunction function in Functions(doc.ProjectItem.FileCodeModel.CodeElements))
            {
                int number = 0;
                EditPoint ep = td.CreateEditPoint(null);
                int first = function.GetStartPoint(vsCMPart.vsCMPartBody).Line;
                int last = function.GetEndPoint(vsCMPart.vsCMPartBody).Line;
                bool continued = false;
                for (int line = first; line < last; line++)
                {
                    ep.MoveToLineAndOffset(line, 1);
                    EditPoint eol = ep.CreateEditPoint();
                    eol.EndOfLine();
                    string text = ep.GetText(eol);
                    string changed = LineNumber.Replace(text, "$1", 1);
                    string code = changed.Trim();
                    if (insert && code.Length > 0 && !code.StartsWith("'") && !continued && !Unnumbered.IsMatch(code))
                        changed = changed.Substring(0, changed.Length - changed.TrimStart().Length) + (number += 10) + ": " + code;
                    continued = code.EndsWith(" _");
                    if (changed != text)
                        ep.ReplaceText(eol, changed, 0);
                }
            }
        }

        private static IEnumerable<CodeFunction> Functions(CodeElements elements)
        {
            foreach (CodeElement element in elements)
            {
                if (element.Kind == vsCMElement.vsCMElementFunction)
                    yield return (CodeFunction)element;
                else if (element.Kind == vsCMElement.vsCMElementProperty)
                {
                    var property = (CodeProperty)element;
                    if (property.Getter != null) yield return property.Getter;
                    if (property.Setter != null) yield return property.Setter;
                }
                else
                {
                    CodeElements children = null;
                    try { children = element.Children; } catch (Exception) { }
                    if (children != null)
                        foreach (CodeFunction f in Functions(children))
                            yield return f;
                }
            }
        }

        // The language's LangID: 1 Visual Basic, 2 C#, 0 for other documents.
        private static int LanguageId(Document doc)
        {
            switch (doc?.Language)
            {
                case "Basic": return 1;
                case "CSharp": return 2;
                default: return 0;
            }
        }

        // The templates of a language that supports error handling, from the team database.
        private List<Template> Templates(int languageId)
        {
            var templates = new List<Template>();
            if (dbTeam == null)
                return templates;
            DAO.Recordset languages = dbTeam.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable);
            bool supported = false;
            for (; !languages.EOF; languages.MoveNext())
                supported |= Convert.ToInt32(languages.Fields["LangID"].Value) == languageId && Convert.ToBoolean(languages.Fields["SupportsEH"].Value);
            languages.Close();
            DAO.Recordset rs = dbTeam.OpenRecordset("EHTemplates", DAO.RecordsetTypeEnum.dbOpenTable);
            for (; !rs.EOF; rs.MoveNext())
            {
                if (supported && Convert.ToInt32(rs.Fields["CategID"].Value) == languageId)
                    templates.Add(new Template
                    {
                        Name = Convert.ToString(rs.Fields["Name"].Value),
                        Header = Convert.ToString(rs.Fields["Header"].Value),
                        Footer = Convert.ToString(rs.Fields["Footer"].Value),
                        Default = Convert.ToBoolean(rs.Fields["Default"].Value),
                    });
            }
            rs.Close();
            return templates;
        }

        private static Template Choose(List<Template> templates, Template selected)
        {
            using (var form = NewForm("Select a 'Try...Catch' Template"))
            {
                var list = new ListBox { Name = "lstTemplates", Dock = DockStyle.Fill, DataSource = templates };
                form.Controls.Add(list);
                form.Shown += (s, e) => list.SelectedItem = selected;
                return form.ShowDialog() == DialogResult.OK ? list.SelectedItem as Template : null;
            }
        }

        private static TCBulkRet AskScope(string title, List<Template> templates, string schemeName)
        {
            var scopes = new[] { "Current member", "Current class", "Current document", "Current project", "Entire solution" };
            var codes = new short[] { 0, 5, 1, 3, 4 };
            var ret = new TCBulkRet { Scope = -1, Scheme = "", Header = "", Footer = "" };
            using (var form = NewForm(title))
            {
                var scope = new ListBox { Name = "lstScopes", Dock = DockStyle.Left, Width = 150, DataSource = scopes };
                var schemes = new ListBox { Name = "lstTemplates", Dock = DockStyle.Fill, DataSource = templates };
                form.Controls.Add(schemes);
                form.Controls.Add(scope);
                schemes.Visible = templates != null;
                form.Shown += (s, e) => { if (templates != null) schemes.SelectedItem = templates.FirstOrDefault(t => t.Name == schemeName) ?? templates.FirstOrDefault(t => t.Default); };
                if (form.ShowDialog() != DialogResult.OK || (templates != null && schemes.SelectedItem == null))
                    return ret;
                ret.Scope = codes[scope.SelectedIndex];
                if (schemes.SelectedItem is Template t)
                {
                    ret.Scheme = t.Name;
                    ret.Header = t.Header;
                    ret.Footer = t.Footer;
                }
            }
            return ret;
        }

        private static Form NewForm(string title)
        {
            var form = new Form { Text = title, Width = 520, Height = 320, StartPosition = FormStartPosition.CenterScreen };
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 34 };
            var cancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel };
            var ok = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK };
            buttons.Controls.Add(cancel);
            buttons.Controls.Add(ok);
            form.Controls.Add(buttons);
            form.AcceptButton = ok;
            form.CancelButton = cancel;
            return form;
        }
    }
}
