// Stand-in for CodeSMART 10's code statistics COM component (AxCsStatsNet10.CStatisticsClass, declared in 049), which
// can't be had; ComStandIns (stubs/ole32) creates it for `New CStatistics` in the Statistics command. GetOption asks in
// its window for the scope (0: the active document, 1: its project, 2: the solution) and keeps it in the setting
// CodeAutomation\Statistics\LastStatisticsScope. DoAnalyze counts the lines (code, comment, blank), the types and the
// members of the scope's C# and VB files (Roslyn's syntax trees) and shows them in its window, or writes them to the
// output pane "Code Statistics" where ShowResults is False.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.CodeAnalysis;
using Cs = Microsoft.CodeAnalysis.CSharp.Syntax;
using Vb = Microsoft.CodeAnalysis.VisualBasic.Syntax;

namespace StatisticsStandIn
{
    [Guid("7F95CB82-9873-4F0B-8EBB-EA6C93083904"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CStatistics : AxCsStatsNet10.CStatistics
    {
        internal const string Section = "CodeAutomation\\Statistics", Key = "LastStatisticsScope";
        private static readonly string[] Scopes = { "Active document", "Active project", "Solution" };
        private EnvDTE.DTE dte;
        private Func<string> lastScope;
        private Action<string> saveScope;

        public void Init(EnvDTE80.DTE2 DTEObject, int Scope, DraraRen.CAppSettings AppSettings_HKCU)
        {
            Init(DTEObject, () => { string s = Section, k = Key; object d = "2"; return Convert.ToString(AppSettings_HKCU.GetSetting(ref s, ref k, ref d)); },
                 v => { string s = Section, k = Key; object o = v; AppSettings_HKCU.SaveSetting(ref s, ref k, ref o); });
        }

        internal void Init(EnvDTE.DTE DTEObject, Func<string> LastScope, Action<string> SaveScope)
        {
            dte = DTEObject;
            lastScope = LastScope;
            saveScope = SaveScope;
        }

        public bool GetOption()
        {
            int.TryParse(lastScope(), out int last);
            var form = new Form { Name = "CodeStatisticsScope", Text = "Code Statistics", FormBorderStyle = FormBorderStyle.FixedDialog, ClientSize = new System.Drawing.Size(260, 130) };
            var options = Scopes.Select((s, i) => new RadioButton { Name = "optScope" + i, Text = s, Checked = i == last, Location = new System.Drawing.Point(12, 8 + 24 * i), AutoSize = true }).ToArray();
            var ok = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK, Location = new System.Drawing.Point(92, 96) };
            var cancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new System.Drawing.Point(174, 96) };
            form.Controls.AddRange(options);
            form.Controls.AddRange(new Control[] { ok, cancel });
            form.AcceptButton = ok;
            form.CancelButton = cancel;
            using (form)
            {
                if (form.ShowDialog() != DialogResult.OK)
                    return false;
                saveScope(Array.FindIndex(options, o => o.Checked).ToString());
                return true;
            }
        }

        public void DoAnalyze(int Scope, bool ShowResults)
        {
            string[] lines = Count(Files(Scope)).Select(c => c.Key + ": " + c.Value).ToArray();
            if (!ShowResults)
            {
                var panes = ((EnvDTE80.DTE2)dte).ToolWindows.OutputWindow.OutputWindowPanes;
                panes.Add("Code Statistics").OutputString(string.Join(Environment.NewLine, lines) + Environment.NewLine);
                return;
            }
            using (var form = new Form { Name = "CodeStatistics", Text = "Code Statistics - " + Scopes[Scope], ClientSize = new System.Drawing.Size(300, 200) })
            {
                var list = new ListBox { Name = "lstCounts", Dock = DockStyle.Fill };
                list.Items.AddRange(lines);
                var close = new Button { Name = "btnClose", Text = "Close", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
                form.Controls.Add(list);
                form.Controls.Add(close);
                form.CancelButton = close;
                form.ShowDialog();
            }
        }

        // The scope's code files as (name, text): an open document's text as it stands in the editor.
        private IEnumerable<KeyValuePair<string, string>> Files(int scope)
        {
            EnvDTE.Document active = dte.ActiveDocument;
            if (scope == 0)
                return active == null ? Enumerable.Empty<KeyValuePair<string, string>>() : new[] { new KeyValuePair<string, string>(active.FullName, Text(active)) };
            IEnumerable<EnvDTE.Project> projects = scope == 1 ? new[] { active?.ProjectItem?.ContainingProject }.Where(p => p != null)
                : dte.Solution.Projects.Cast<EnvDTE.Project>();
            return projects.SelectMany(p => Items(p.ProjectItems))
                .Select(i => i.FileNames[1]).Where(f => f != null && (f.EndsWith(".vb", StringComparison.OrdinalIgnoreCase) || f.EndsWith(".cs", StringComparison.OrdinalIgnoreCase)))
                .Distinct().Select(f => new KeyValuePair<string, string>(f, Open(f) is EnvDTE.Document d ? Text(d) : File.ReadAllText(f)));
        }

        private static IEnumerable<EnvDTE.ProjectItem> Items(EnvDTE.ProjectItems items)
        {
            return items == null ? Enumerable.Empty<EnvDTE.ProjectItem>() : items.Cast<EnvDTE.ProjectItem>().SelectMany(i => new[] { i }.Concat(Items(i.ProjectItems)));
        }

        private EnvDTE.Document Open(string file)
        {
            return dte.Documents.Cast<EnvDTE.Document>().FirstOrDefault(d => string.Equals(d.FullName, file, StringComparison.OrdinalIgnoreCase));
        }

        private static string Text(EnvDTE.Document document)
        {
            var text = (EnvDTE.TextDocument)document.Object("TextDocument");
            return text.StartPoint.CreateEditPoint().GetText(text.EndPoint);
        }

        // A line with a token or a directive is code; else one with a comment is a comment line; else it is blank.
        internal static List<KeyValuePair<string, int>> Count(IEnumerable<KeyValuePair<string, string>> files)
        {
            int count = 0, lines = 0, code = 0, comments = 0, types = 0, members = 0;
            foreach (var file in files)
            {
                bool basic = file.Key.EndsWith(".vb", StringComparison.OrdinalIgnoreCase);
                SyntaxNode root = basic ? Microsoft.CodeAnalysis.VisualBasic.VisualBasicSyntaxTree.ParseText(file.Value).GetRoot()
                    : Microsoft.CodeAnalysis.CSharp.CSharpSyntaxTree.ParseText(file.Value).GetRoot();
                var text = root.SyntaxTree.GetText();
                var codeLines = new HashSet<int>();
                var commentLines = new HashSet<int>();
                foreach (SyntaxToken token in root.DescendantTokens().Where(t => t.Span.Length > 0))
                    codeLines.Add(text.Lines.GetLineFromPosition(token.SpanStart).LineNumber);
                foreach (SyntaxTrivia trivia in root.DescendantTrivia(descendIntoTrivia: false))
                {
                    HashSet<int> set = trivia.IsDirective ? codeLines : IsComment(trivia) ? commentLines : null;
                    if (set == null)
                        continue;
                    var span = text.Lines.GetLinePositionSpan(trivia.Span);
                    // A documentation comment ends with its line break: the next line isn't its own.
                    int end = span.End.Line > span.Start.Line && span.End.Character == 0 ? span.End.Line - 1 : span.End.Line;
                    for (int line = span.Start.Line; line <= end; line++)
                        set.Add(line);
                }
                count++;
                lines += text.Lines.Count - (file.Value.EndsWith("\n") ? 1 : 0);
                code += codeLines.Count;
                comments += commentLines.Count(l => !codeLines.Contains(l));
                types += root.DescendantNodes().Count(n => basic ? n is Vb.TypeBlockSyntax || n is Vb.EnumBlockSyntax || n is Vb.DelegateStatementSyntax
                    : n is Cs.BaseTypeDeclarationSyntax || n is Cs.DelegateDeclarationSyntax);
                members += root.DescendantNodes().Sum(n => basic ? BasicMembers(n) : CSharpMembers(n));
            }
            return new List<KeyValuePair<string, int>>
            {
                new KeyValuePair<string, int>("Files", count), new KeyValuePair<string, int>("Lines", lines),
                new KeyValuePair<string, int>("Code lines", code), new KeyValuePair<string, int>("Comment lines", comments),
                new KeyValuePair<string, int>("Blank lines", lines - code - comments), new KeyValuePair<string, int>("Types", types),
                new KeyValuePair<string, int>("Members", members)
            };
        }

        private static bool IsComment(SyntaxTrivia trivia)
        {
            string kind = trivia.Language == LanguageNames.VisualBasic ? ((Microsoft.CodeAnalysis.VisualBasic.SyntaxKind)trivia.RawKind).ToString()
                : ((Microsoft.CodeAnalysis.CSharp.SyntaxKind)trivia.RawKind).ToString();
            return kind.Contains("Comment");
        }

        // Methods, constructors, operators, properties, events and fields (one a variable).
        private static int CSharpMembers(SyntaxNode node)
        {
            if (node is Cs.BaseFieldDeclarationSyntax field)
                return field.Declaration.Variables.Count;
            return node is Cs.BaseMethodDeclarationSyntax || node is Cs.BasePropertyDeclarationSyntax ? 1 : 0;
        }

        private static int BasicMembers(SyntaxNode node)
        {
            if (node is Vb.FieldDeclarationSyntax field)
                return field.Declarators.Sum(d => d.Names.Count);
            if (node is Vb.MethodBlockSyntax || node is Vb.ConstructorBlockSyntax || node is Vb.OperatorBlockSyntax || node is Vb.PropertyBlockSyntax || node is Vb.EventBlockSyntax)
                return 1;
            // A declaration without a body: in an interface, MustOverride, a Declare, an auto-property or a plain event.
            return (node is Vb.MethodStatementSyntax || node is Vb.PropertyStatementSyntax || node is Vb.EventStatementSyntax || node is Vb.DeclareStatementSyntax)
                && !(node.Parent is Vb.MethodBlockBaseSyntax || node.Parent is Vb.PropertyBlockSyntax || node.Parent is Vb.EventBlockSyntax) ? 1 : 0;
        }
    }
}
