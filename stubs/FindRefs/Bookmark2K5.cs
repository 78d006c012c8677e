// Stand-in for the 2K5 edition's bookmark inserter (ObvaVo.CBookmarkClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `New CBookmark` in 022's CbrBookmarks. InsertBookmark puts a bookmark comment
// (' BOOKMARK in VB, // BOOKMARK in C#), indented as the caret's line, on a new line above it: the comment that
// Find Bookmarks lists. InsertCSBookmarks puts that comment above each control statement (If, For, For Each, While,
// Do, Select Case, Try; C# if, for, foreach, while, do, switch, try) of the member at the caret (from the code
// window) or of the document, where none stands yet; RemoveCSBookmarks takes those comments out again.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using EnvDTE;
using Microsoft.CodeAnalysis;
using Cs = Microsoft.CodeAnalysis.CSharp.Syntax;
using Vb = Microsoft.CodeAnalysis.VisualBasic.Syntax;

namespace FindRefsStandIn
{
    [Guid("067DF6BC-3A73-4B96-B534-5951D7C7C8D5"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CBookmark2K5 : ObvaVo.CBookmark
    {
        private DTE dte;

        public void Init(ref DTE DTEObject, ref AddIn AddInObject, ref CyvaTor.CAppSettings AppSettingsObject)
        {
            dte = DTEObject;
        }

        public void InsertBookmark()
        {
            var document = (TextDocument)dte.ActiveDocument.Object("TextDocument");
            int line = document.Selection.ActivePoint.Line;
            var start = document.CreateEditPoint(null);
            start.MoveToLineAndOffset(line, 1);
            string text = start.GetLines(line, line + 1);
            string indent = text.Substring(0, text.Length - text.TrimStart().Length);
            start.Insert(indent + (dte.ActiveDocument.Language == "CSharp" ? "// " : "' ") + "BOOKMARK\r\n");
        }

        public void InsertCSBookmarks(bool FromCodeWindow)
        {
            bool cs = dte.ActiveDocument.Language == "CSharp";
            var point = ((TextDocument)dte.ActiveDocument.Object("TextDocument")).CreateEditPoint(null);
            foreach (int line in ControlStatementLines(FromCodeWindow, cs))
            {
                if (IsBookmark(point, line - 1))
                    continue;
                point.MoveToLineAndOffset(line, 1);
                string text = point.GetLines(line, line + 1);
                point.Insert(text.Substring(0, text.Length - text.TrimStart().Length) + (cs ? "// " : "' ") + "BOOKMARK\r\n");
            }
        }

        public void RemoveCSBookmarks(bool FromCodeWindow)
        {
            var point = ((TextDocument)dte.ActiveDocument.Object("TextDocument")).CreateEditPoint(null);
            foreach (int line in ControlStatementLines(FromCodeWindow, dte.ActiveDocument.Language == "CSharp"))
            {
                if (!IsBookmark(point, line - 1))
                    continue;
                var next = point.CreateEditPoint();
                next.MoveToLineAndOffset(line, 1);
                point.MoveToLineAndOffset(line - 1, 1);
                point.Delete(next);
            }
        }

        private static bool IsBookmark(EditPoint point, int line)
        {
            return line >= 1 && Regex.IsMatch(point.GetLines(line, line + 1), @"^\s*(//|')\s*BOOKMARK\s*$");
        }

        // The lines of the control statements, last first, of the member at the caret (from the code window) or of the
        // document; none, said on the status bar, where the caret is in no member.
        private IEnumerable<int> ControlStatementLines(bool fromCodeWindow, bool cs)
        {
            var document = (TextDocument)dte.ActiveDocument.Object("TextDocument");
            int first = 1, last = document.EndPoint.Line;
            if (fromCodeWindow)
            {
                CodeElement member;
                try
                {
                    member = document.Selection.ActivePoint.get_CodeElement(vsCMElement.vsCMElementFunction) ?? document.Selection.ActivePoint.get_CodeElement(vsCMElement.vsCMElementProperty);
                }
                catch (Exception)
                {
                    member = null;
                }
                if (member == null)
                {
                    dte.StatusBar.Text = "Control Statement Bookmarks: there is no member at the caret.";
                    return new int[0];
                }
                first = member.StartPoint.Line;
                last = member.EndPoint.Line;
            }
            string text = document.StartPoint.CreateEditPoint().GetText(document.EndPoint);
            SyntaxNode root = cs ? Microsoft.CodeAnalysis.CSharp.CSharpSyntaxTree.ParseText(text).GetRoot() : Microsoft.CodeAnalysis.VisualBasic.VisualBasicSyntaxTree.ParseText(text).GetRoot();
            return root.DescendantNodes().Where(n => cs ? IsCsControlStatement(n) : IsVbControlStatement(n))
                .Select(n => n.GetLocation().GetLineSpan().StartLinePosition.Line + 1)
                .Where(line => line >= first && line <= last).Distinct().OrderByDescending(line => line).ToList();
        }

        private static bool IsCsControlStatement(SyntaxNode node)
        {
            return (node is Cs.IfStatementSyntax && !(node.Parent is Cs.ElseClauseSyntax)) || node is Cs.ForStatementSyntax || node is Cs.CommonForEachStatementSyntax
                || node is Cs.WhileStatementSyntax || node is Cs.DoStatementSyntax || node is Cs.SwitchStatementSyntax || node is Cs.TryStatementSyntax;
        }

        private static bool IsVbControlStatement(SyntaxNode node)
        {
            return node is Vb.MultiLineIfBlockSyntax || node is Vb.SingleLineIfStatementSyntax || node is Vb.ForOrForEachBlockSyntax || node is Vb.WhileBlockSyntax
                || node is Vb.DoLoopBlockSyntax || node is Vb.SelectBlockSyntax || node is Vb.TryBlockSyntax;
        }
    }
}
