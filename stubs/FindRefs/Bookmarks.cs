// Part of the find references stand-in (see Browser.cs): the bookmarks browser (SynoLia.CBrowserClass).
// FindBookmarks lists the CodeSMART bookmarks and the Task List tokens in the comments of the solution's files (C#
// and VB, their current texts): a comment that begins with BOOKMARK, TODO, HACK or UNDONE (any case, a colon after
// it optional), one row each with its token and the comment's text.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using GridEX20;
using Microsoft.CodeAnalysis;
using SynoLia;

namespace FindRefsStandIn
{
    [Guid("D118D8EF-C444-4102-8919-B3FBF460FA66"), ClassInterface(ClassInterfaceType.None)]
    public class CBookmarksBrowser : Browser, _CBrowser, __CBrowser_Event
    {
        private static readonly Regex Bookmark = new Regex(@"^(?:'|//|/\*|REM\b)\s*(BOOKMARK|TODO|HACK|UNDONE)\b:?\s*(.*?)\s*(?:\*/)?$", RegexOptions.IgnoreCase | RegexOptions.Singleline);

        private bool searched;

        public event __CBrowser_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        public event __CBrowser_SelectInCodeEventHandler SelectInCode;

        protected override string Caption
        {
            get { return "Find Bookmarks"; }
        }

        protected override string WindowGuid
        {
            get { return "{9E4A1C53-27B8-4F0D-8B6E-3A5C1D7F2E90}"; }
        }

        protected override string[] Columns
        {
            get { return new[] { "File", "Line", "Token", "Text" }; }
        }

        public void FindBookmarks()
        {
            var rows = new List<Row>();
            foreach (string file in SolutionFiles(dte).OrderBy(f => f, StringComparer.OrdinalIgnoreCase))
            {
                SyntaxTree tree = file.EndsWith(".vb", StringComparison.OrdinalIgnoreCase)
                    ? Microsoft.CodeAnalysis.VisualBasic.VisualBasicSyntaxTree.ParseText(Text(dte, file))
                    : Microsoft.CodeAnalysis.CSharp.CSharpSyntaxTree.ParseText(Text(dte, file));
                foreach (SyntaxTrivia comment in tree.GetRoot().DescendantTrivia())
                {
                    Match match = Bookmark.Match(comment.ToString());
                    if (!match.Success)
                        continue;
                    var start = tree.GetLineSpan(comment.Span).StartLinePosition;
                    int line = start.Line + 1;
                    rows.Add(new Row { File = file, Line = line, Column = start.Character + 1, Length = comment.Span.Length, Cells = new[] { file, line.ToString(), match.Groups[1].Value.ToUpperInvariant(), match.Groups[2].Value } });
                }
            }
            searched = true;
            int files = rows.Select(r => r.File).Distinct(StringComparer.OrdinalIgnoreCase).Count();
            Show(rows, rows.Count == 0 ? "No bookmarks or Task List tokens found." : rows.Count + " bookmark(s) and Task List token(s) in " + files + " file(s).", "Bookmarks and Task List tokens");
        }

        protected override void Search()
        {
            FindBookmarks();
        }

        protected override bool CanRefresh
        {
            get { return searched; }
        }

        protected override bool Rerun()
        {
            if (searched)
                FindBookmarks();
            return searched;
        }

        protected override void RaiseSelectInCode(int line)
        {
            SelectInCode?.Invoke(line);
        }

        protected override void RaisePopupAsked(jgexHitTestConstants hitTest, bool groupByBoxVisible, int rowCount, bool isRowSelected, bool canRefresh, string info)
        {
            bool docked = true;
            FindMenuPopupAsked?.Invoke(ref hitTest, ref docked, ref groupByBoxVisible, ref rowCount, ref isRowSelected, ref canRefresh, ref info);
        }
    }
}
