// Stand-in for the regular comments COM component of CodeSMART 2008 for VS 2005/2008 (AxCsCommentsNet2K5.CCommentsClass,
// declared in 057), which can't be had; ComStandIns (stubs/ole32) creates it for `New CCommentsClass` in 022's
// commenting tools. The VS 2003 and CodeSMART 10 components (CComments2K3.cs, CComments10.cs) hand on to it.
// The comment templates are the rows of the team database's CommentTemplates table (TemplateID: the kind that
// InsertComment is given, 6 the custom embrace comment, 9 the inline one; Template: its text, %NAME%, %FILE%,
// %AUTHOR%, %DATE% and %TIME% filled in), made with plain templates when it is missing. A header goes above the
// document, or above the type or member that holds the caret, an embrace comment's two lines above and below the
// selected lines, an inline comment at the end of the caret's line; each line starts with the language's comment mark.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using AxCsCommentsNet2K5;

namespace CommentsStandIn
{
    [Guid("A3F96D27-0B5E-4C88-8E12-6D47C9B03F1A"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CComments2K5 : CComments
    {
        private const string Table = "CommentTemplates";
        private const int Custom = 6, Inline = 9;

        private static readonly Dictionary<int, string> Plain = new Dictionary<int, string>
        {
            { 0, "File: %FILE%\nAuthor: %AUTHOR%\nCreated: %DATE%" },
            { 1, "Class: %NAME%\nAuthor: %AUTHOR%\nCreated: %DATE%" },
            { 2, "Member: %NAME%\nAuthor: %AUTHOR%\nCreated: %DATE%" },
            { 3, "<Added by: %AUTHOR% at: %TIME% on: %DATE%>\n</Added by>" },
            { 4, "<Modified by: %AUTHOR% at: %TIME% on: %DATE%>\n</Modified by>" },
            { 5, "<Removed by: %AUTHOR% at: %TIME% on: %DATE%>\n</Removed by>" },
            { Custom, "<%AUTHOR% at: %TIME% on: %DATE%>\n</%AUTHOR%>" },
            { 7, "Interface: %NAME%\nAuthor: %AUTHOR%\nCreated: %DATE%" },
            { 8, "Module: %NAME%\nAuthor: %AUTHOR%\nCreated: %DATE%" },
            { Inline, "%AUTHOR% on %DATE%: " },
        };

        // The declarations that each kind of header goes above, in VB and in C#.
        private static readonly Regex VbType = new Regex(@"^\s*(?:(?:Public|Private|Friend|Protected|Shared|Partial|MustInherit|NotInheritable|Shadows)\s+)*(?:Class|Interface|Module|Structure)\s+(\w+)", RegexOptions.IgnoreCase);
        private static readonly Regex VbMember = new Regex(@"^\s*(?:(?:Public|Private|Friend|Protected|Shared|Overrides|Overridable|Overloads|MustOverride|NotOverridable|ReadOnly|WriteOnly|Default|Static|Shadows|Partial)\s+)*(?:Sub|Function|Property|Event|Operator)\s+(\w+)", RegexOptions.IgnoreCase);
        private static readonly Regex CsType = new Regex(@"^\s*(?:\w+\s+)*(?:class|interface|struct)\s+(\w+)");
        private static readonly Regex CsMember = new Regex(@"^\s*(?:\w+\s+)*(?!return\b|new\b|else\b|await\b|throw\b)[\w<>\[\],.?]+\s+(\w+)\s*\(");

        // The IDE's active document (DTE and DTE2 share no interface here).
        private Func<EnvDTE.Document> active;
        private DAO.Database team;

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject, CyvaTor.CAppSettings AppSettings_HKCU, CyvaTor.CAppSettings AppSettings_HKLM, DAO.Database DbCode, DAO.Database DbTeam, DAO.Workspace WorkspaceObject)
        {
            Start(() => DTEObject.ActiveDocument, DbTeam);
        }

        internal void Start(Func<EnvDTE.Document> ActiveDocument, DAO.Database DbTeam)
        {
            active = ActiveDocument;
            team = DbTeam;
        }

        public void InsertComment(ECmt_type CommentType) => Insert((int)CommentType);

        public void InsertEmbraceCustomComment() => Insert(Custom);

        public void InsertRightComment() => Insert(Inline);

        public void Shutdown()
        {
            active = null;
            team = null;
        }

        internal void Insert(int kind)
        {
            EnvDTE.Document document = active();
            var doc = (EnvDTE.TextDocument)document.Object("TextDocument");
            bool vb = document.Language == "Basic";
            string mark = vb ? "'" : "//";
            var selection = doc.Selection;
            int top = selection.TopPoint.Line, bottom = selection.BottomPoint.Line;
            if (bottom > top && selection.BottomPoint.LineCharOffset == 1)
                bottom--;
            EnvDTE.EditPoint point = doc.StartPoint.CreateEditPoint();
            string[] lines = point.GetLines(1, doc.EndPoint.Line + 1).Split('\n');
            string end = lines[0].EndsWith("\r") ? "\r\n" : "\n";
            string name = "";
            int at = 1;
            if (kind == 1 || kind == 7 || kind == 8 || kind == 2)
            {
                Regex declaration = kind == 2 ? (vb ? VbMember : CsMember) : (vb ? VbType : CsType);
                for (at = selection.ActivePoint.Line; at >= 1; at--)
                {
                    Match match = declaration.Match(lines[at - 1]);
                    if (match.Success)
                    {
                        name = match.Groups[1].Value;
                        break;
                    }
                }
                if (at < 1)
                    return;
            }
            string[] text = Fill(Templates()[kind], name, document.Name).Split('\n');
            if (kind == Inline)
            {
                point.MoveToLineAndOffset(top, 1);
                point.EndOfLine();
                point.Insert(" " + mark + " " + text[0]);
                return;
            }
            if (kind >= 3 && kind <= Custom)
            {
                at = top;
                point.MoveToLineAndOffset(bottom, 1);
                point.EndOfLine();
                point.Insert(end + Indent(lines[top - 1]) + mark + " " + string.Join(" ", text, 1, text.Length - 1));
                Array.Resize(ref text, 1);
            }
            string indent = Indent(lines[at - 1]);
            point.MoveToLineAndOffset(at, 1);
            foreach (string line in text)
                point.Insert(indent + mark + " " + line + end);
        }

        private static string Indent(string line) => line.Substring(0, line.Length - line.TrimStart().Length);

        private static string Fill(string template, string name, string file)
        {
            return template.Replace("\r", "").Replace("%NAME%", name).Replace("%FILE%", file).Replace("%AUTHOR%", Environment.UserName)
                .Replace("%DATE%", DateTime.Now.ToShortDateString()).Replace("%TIME%", DateTime.Now.ToShortTimeString());
        }

        // The table's templates by kind, the table made with the plain ones where it is missing.
        private Dictionary<int, string> Templates()
        {
            try
            {
                team.TableDefs[Table].ToString();
            }
            catch (COMException)
            {
                DAO.TableDef table = team.CreateTableDef(Table);
                table.Fields.Append(table.CreateField("TemplateID", DAO.DataTypeEnum.dbLong));
                table.Fields.Append(table.CreateField("Template", DAO.DataTypeEnum.dbMemo));
                team.TableDefs.Append(table);
                Write(Plain);
            }
            var templates = new Dictionary<int, string>(Plain);
            DAO.Recordset rows = team.OpenRecordset(Table, DAO.RecordsetTypeEnum.dbOpenTable);
            for (; !rows.EOF; rows.MoveNext())
                templates[Convert.ToInt32(rows.Fields["TemplateID"].Value)] = Convert.ToString(rows.Fields["Template"].Value);
            rows.Close();
            return templates;
        }

        private void Write(Dictionary<int, string> templates)
        {
            var left = new Dictionary<int, string>(templates);
            DAO.Recordset rows = team.OpenRecordset(Table, DAO.RecordsetTypeEnum.dbOpenTable);
            for (; !rows.EOF; rows.MoveNext())
            {
                int id = Convert.ToInt32(rows.Fields["TemplateID"].Value);
                if (!left.TryGetValue(id, out string text))
                    continue;
                rows.Edit();
                rows.Fields["Template"].Value = text;
                rows.Update();
                left.Remove(id);
            }
            foreach (var item in left)
            {
                rows.AddNew();
                rows.Fields["TemplateID"].Value = item.Key;
                rows.Fields["Template"].Value = item.Value;
                rows.Update();
            }
            rows.Close();
        }

        // The templates manager: each kind's template in a box; OK writes them back.
        public void CustomizeTemplates()
        {
            Dictionary<int, string> texts = Templates();
            var ids = new List<int>(texts.Keys);
            ids.Sort();
            using (var form = new Form { Name = "CommentTemplates", Text = "Regular Comment Templates", ShowInTaskbar = false })
            {
                var kind = new ComboBox { Name = "cboKind", DropDownStyle = ComboBoxStyle.DropDownList, Dock = DockStyle.Top };
                var text = new TextBox { Name = "txtTemplate", Multiline = true, AcceptsReturn = true, Dock = DockStyle.Fill };
                var ok = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
                foreach (int id in ids)
                    kind.Items.Add(id);
                int shown = -1;
                kind.SelectedIndexChanged += (s, e) =>
                {
                    if (shown >= 0)
                        texts[shown] = text.Text.Replace("\r", "");
                    shown = (int)kind.SelectedItem;
                    text.Text = texts[shown].Replace("\n", Environment.NewLine);
                };
                form.Controls.AddRange(new Control[] { text, kind, ok });
                kind.SelectedIndex = 0;
                if (form.ShowDialog() != DialogResult.OK)
                    return;
                texts[shown] = text.Text.Replace("\r", "");
            }
            Write(texts);
        }
    }
}
