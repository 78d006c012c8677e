// Stand-in for the work of the product's code builders COM components, which can't be had; each edition's
// component class (CCodeBuildersNet10.cs, CCodeBuildersNet2K5.cs) hands its calls here. The builders work on the
// IDE's active document, in C# or Visual Basic by its language:
// - NewProperty and NewMethod add a member to the class at the caret: after the member that holds the caret, else
//   at the end of the class. NewClass adds a class after the class at the caret, else before the caret's line.
//   The name and type come from a plain window (InputWindow) in place of the component's wizard; a method without
//   a type is a void method (a Sub).
// - NewLongString turns the text of the window (first the selected text) into a string variable, a line of the
//   text a line of code, joined with a space; it takes the place of the selected lines.
// - SwitchAssignmentValues switches the two sides of each assignment of the selected lines (or the caret's line).
// No class at the caret, a name that is no name and an empty text change nothing; the status bar says why.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using EnvDTE;

namespace CodeBuildersStandIn
{
    public sealed class CodeBuilder
    {
        private static readonly Regex Name = new Regex(@"^[A-Za-z_][A-Za-z0-9_]*$");

        private readonly DTE dte;

        public CodeBuilder(DTE dte)
        {
            this.dte = dte;
        }

        private TextDocument Document
        {
            get { return (TextDocument)dte.ActiveDocument.Object("TextDocument"); }
        }

        private bool Basic
        {
            get { return Document.Language == "Basic"; }
        }

        public void NewProperty()
        {
            CodeElement owner = ClassAtCaret("Add New Property");
            string[] values = owner == null ? null : Ask("Add New Property", ("Name", ""), ("Type", Basic ? "String" : "string"));
            if (values == null)
                return;
            string type = values[1].Trim().Length > 0 ? values[1].Trim() : Basic ? "Object" : "object";
            AddMember(owner, Basic ? new[] { "Public Property " + values[0] + " As " + type } : new[] { "public " + type + " " + values[0] + " { get; set; }" });
        }

        public void NewMethod()
        {
            CodeElement owner = ClassAtCaret("Add New Method");
            string[] values = owner == null ? null : Ask("Add New Method", ("Name", ""), ("Type", ""));
            if (values == null)
                return;
            string type = values[1].Trim();
            bool function = type.Length > 0 && !(type == "void" && !Basic);
            string[] lines;
            if (Basic)
                lines = function
                    ? new[] { "Public Function " + values[0] + "() As " + type, "    Return Nothing", "End Function" }
                    : new[] { "Public Sub " + values[0] + "()", "End Sub" };
            else
                lines = function
                    ? new[] { "public " + type + " " + values[0] + "()", "{", "    return default(" + type + ");", "}" }
                    : new[] { "public void " + values[0] + "()", "{", "}" };
            AddMember(owner, lines);
        }

        public void NewClass()
        {
            string[] values = Ask("Insert New Class", ("Name", ""));
            if (values == null)
                return;
            string[] lines = Basic ? new[] { "Public Class " + values[0], "End Class" } : new[] { "public class " + values[0], "{", "}" };
            TextSelection selection = Document.Selection;
            var owner = selection.ActivePoint.get_CodeElement(vsCMElement.vsCMElementClass) as CodeElement;
            if (owner != null)
                Insert(owner.EndPoint.Line + 1, Indent(owner.StartPoint.Line), lines, true);
            else
                Insert(selection.ActivePoint.Line, Indent(selection.ActivePoint.Line), lines, false);
        }

        public void NewLongString()
        {
            TextSelection selection = Document.Selection;
            string[] values = Ask("New Long or SQL String", ("Name", "sSQL"), ("Text", selection.Text));
            if (values == null)
                return;
            List<string> parts = values[1].Split('\n').Select(l => l.Trim()).Where(l => l.Length > 0).ToList();
            if (parts.Count == 0)
            {
                dte.StatusBar.Text = "New Long or SQL String: there is no text.";
                return;
            }
            string join = Basic ? " & _" : " +";
            var lines = new List<string>();
            for (int i = 0; i < parts.Count; i++)
            {
                string literal = "\"" + (Basic ? parts[i].Replace("\"", "\"\"") : parts[i].Replace("\\", "\\\\").Replace("\"", "\\\"")) + (i < parts.Count - 1 ? " \"" + join : "\"");
                lines.Add(i == 0 ? (Basic ? "Dim " + values[0] + " As String = " : "string " + values[0] + " = ") + literal : "    " + literal);
            }
            if (!Basic)
                lines[lines.Count - 1] += ";";
            int top = selection.TopPoint.Line, bottom = LastSelectedLine(selection);
            string indent = Indent(top);
            if (!selection.IsEmpty)
                ReplaceLines(top, bottom, "");
            Insert(top, indent, lines.ToArray(), false, !selection.IsEmpty);
        }

        public void SwitchAssignmentValues()
        {
            TextSelection selection = Document.Selection;
            int top = selection.TopPoint.Line, bottom = LastSelectedLine(selection);
            EditPoint point = Document.StartPoint.CreateEditPoint();
            string[] lines = point.GetLines(top, bottom + 1).Split('\n');
            string[] switched = lines.Select(Switch).ToArray();
            if (!switched.SequenceEqual(lines))
                ReplaceLines(top, bottom, string.Join("\n", switched));
        }

        /// <summary>
        /// The line with its assignment's two sides switched; a line without one (a declaration, a comparison, a
        /// compound assignment, a literal or a computed value) is left as it is. A C# statement's end and a comment
        /// stay at the end.
        /// </summary>
        private string Switch(string line)
        {
            string text = line.TrimEnd('\r');
            int end = Outside(text, Basic ? "'" : "//");
            if (!Basic)
                end = Math.Min(end, Outside(text, ";"));
            string statement = text.Substring(0, end).TrimEnd();
            int equals = Outside(statement, "=");
            if (equals == statement.Length || equals == 0 || "=!<>+-*/%&|^:\\".IndexOf(statement[equals - 1]) >= 0
                || (equals + 1 < statement.Length && (statement[equals + 1] == '=' || statement[equals + 1] == '>')))
                return line;
            string left = statement.Substring(0, equals).Trim(), right = statement.Substring(equals + 1).Trim();
            if (!IsTarget(left) || !IsTarget(right))
                return line;
            string indent = text.Substring(0, text.Length - text.TrimStart().Length);
            return indent + right + " = " + left + text.Substring(statement.Length) + line.Substring(text.Length);
        }

        /// <summary>Something a value can be assigned to: a name, a member or an element (no literal, no blank outside brackets).</summary>
        private static bool IsTarget(string side)
        {
            int depth = 0;
            foreach (char c in side)
            {
                if (c == '(' || c == '[')
                    depth++;
                else if (c == ')' || c == ']')
                    depth--;
                else if (char.IsWhiteSpace(c) && depth == 0)
                    return false;
            }
            return side.Length > 0 && (char.IsLetter(side[0]) || side[0] == '_' || side[0] == '@');
        }

        /// <summary>Where the token first stands outside a string literal, or the text's length.</summary>
        private static int Outside(string text, string token)
        {
            bool inString = false;
            for (int i = 0; i < text.Length; i++)
            {
                if (text[i] == '"')
                    inString = !inString;
                else if (!inString && string.CompareOrdinal(text, i, token, 0, token.Length) == 0)
                    return i;
            }
            return text.Length;
        }

        private CodeElement ClassAtCaret(string builder)
        {
            var owner = Document.Selection.ActivePoint.get_CodeElement(vsCMElement.vsCMElementClass) as CodeElement;
            if (owner == null)
                dte.StatusBar.Text = builder + ": the caret is in no class.";
            return owner;
        }

        /// <summary>The lines go after the member of the class that holds the caret, else at the end of the class.</summary>
        private void AddMember(CodeElement owner, string[] lines)
        {
            string indent = Indent(owner.StartPoint.Line) + new string(' ', Document.IndentSize);
            int caret = Document.Selection.ActivePoint.Line;
            CodeElement member = owner.Children.Cast<CodeElement>().FirstOrDefault(m => m.StartPoint.Line <= caret && caret <= m.EndPoint.Line);
            if (member != null)
                Insert(member.EndPoint.Line + 1, indent, lines, true);
            else
            {
                int line = owner.GetEndPoint(vsCMPart.vsCMPartBody).Line;
                string previous = Document.StartPoint.CreateEditPoint().GetLines(line - 1, line).Trim();
                Insert(line, indent, lines, previous.Length > 0 && !previous.EndsWith("{") && line - 1 != owner.StartPoint.Line);
            }
        }

        /// <summary>Inserts the lines, indented, before the given line; after a blank line where asked.</summary>
        private void Insert(int line, string indent, string[] lines, bool blankLineBefore, bool replacingLine = false)
        {
            string all = Document.StartPoint.CreateEditPoint().GetText(Document.EndPoint);
            string eol = all.Contains("\r\n") ? "\r\n" : "\n";
            EditPoint point = Document.StartPoint.CreateEditPoint();
            string text = (blankLineBefore ? eol : "") + string.Join(eol, lines.Select(l => indent + l)) + (replacingLine ? "" : eol);
            if (line > LineCount(all))
            {
                point.EndOfDocument();
                text = (all.EndsWith("\n") || all.Length == 0 ? "" : eol) + text;
            }
            else
                point.MoveToLineAndOffset(line, 1);
            point.Insert(text);
        }

        private void ReplaceLines(int top, int bottom, string text)
        {
            EditPoint start = Document.StartPoint.CreateEditPoint();
            start.MoveToLineAndOffset(top, 1);
            EditPoint end = start.CreateEditPoint();
            end.MoveToLineAndOffset(bottom, 1);
            end.EndOfLine();
            start.ReplaceText(end, text, 0);
        }

        private static int LineCount(string text)
        {
            return text.Count(c => c == '\n') + 1;
        }

        /// <summary>A selection that ends at the start of a line doesn't hold that line.</summary>
        private static int LastSelectedLine(TextSelection selection)
        {
            int bottom = selection.BottomPoint.Line;
            return bottom > selection.TopPoint.Line && selection.BottomPoint.LineCharOffset == 1 ? bottom - 1 : bottom;
        }

        private string Indent(int line)
        {
            return Regex.Match(Document.StartPoint.CreateEditPoint().GetLines(line, line + 1), @"^[ \t]*").Value;
        }

        /// <summary>The window's values, the first a name; null (and the reason on the status bar) when cancelled or not a name.</summary>
        private string[] Ask(string title, params (string Label, string Value)[] fields)
        {
            string[] values = InputWindow.Ask(title, fields);
            if (values == null)
                return null;
            values[0] = values[0].Trim();
            if (!Name.IsMatch(values[0]))
            {
                dte.StatusBar.Text = title + ": '" + values[0] + "' is not a name.";
                return null;
            }
            return values;
        }
    }

    /// <summary>
    /// A plain window of labelled text boxes (named "txt" and the label) with OK and Cancel, in place of the
    /// component's wizards.
    /// </summary>
    public static class InputWindow
    {
        /// <summary>The boxes' texts when OK is pressed, else null. A box labelled Text takes several lines.</summary>
        public static string[] Ask(string title, params (string Label, string Value)[] fields)
        {
            using (var form = new Form { Text = title, Width = 420, Height = 140 + 30 * fields.Length, StartPosition = FormStartPosition.CenterScreen })
            {
                var boxes = new List<TextBox>();
                int top = 8;
                foreach (var field in fields)
                {
                    bool multiline = field.Label == "Text";
                    var box = new TextBox { Name = "txt" + field.Label, Text = field.Value, Left = 80, Top = top, Width = 310, Multiline = multiline, Height = multiline ? 60 : 20, AcceptsReturn = multiline };
                    form.Controls.Add(new Label { Text = field.Label, Left = 8, Top = top + 3, Width = 70 });
                    form.Controls.Add(box);
                    boxes.Add(box);
                    top += box.Height + 10;
                }
                var ok = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK, Left = 230, Top = top };
                var cancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 315, Top = top };
                form.Controls.AddRange(new Control[] { ok, cancel });
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                if (form.ShowDialog() != DialogResult.OK)
                    return null;
                return boxes.Select(b => b.Text).ToArray();
            }
        }
    }
}
