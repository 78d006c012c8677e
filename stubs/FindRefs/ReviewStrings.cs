// Part of the find references stand-in (see Browser.cs): CodeSMART 10's review strings component
// (PelveRix.CRevStrClass), which can't be had; ComStandIns (stubs/ole32) creates it for 054's `New PelveRix.CRevStr`.
// BrowseStrings (and the pane's New Search) lists the string literals of the active document, or of the solution's
// C# and VB files when no code document is active, in the result pane: one row a literal, as written, with its file,
// line and column. Refresh reviews the same files again. CodeSMART 2008's review strings for VS 2005
// (BrisaRa.CRevStrClass, ReviewStrings2K5.cs) and VS 2003 (GarveRix.CRevStrClass, ReviewStrings2K3.cs) are this one
// with those editions' Init and events.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using EnvDTE;
using GridEX20;
using Microsoft.CodeAnalysis;
using Cs = Microsoft.CodeAnalysis.CSharp;
using Vb = Microsoft.CodeAnalysis.VisualBasic;

namespace FindRefsStandIn
{
    [Guid("627EAD67-57A2-4212-AECF-C7F19A7CAAAC"), ClassInterface(ClassInterfaceType.None)]
    public class CRevStr : Browser, PelveRix._CRevStr, PelveRix.__CRevStr_Event
    {
        private List<string> lastFiles;
        private string lastTitle;

        public event PelveRix.__CRevStr_FindMenuPopupAskedEventHandler FindMenuPopupAsked;
        public event PelveRix.__CRevStr_SelectInCodeEventHandler SelectInCode;

        protected override string Caption
        {
            get { return "Strings Review"; }
        }

        protected override string WindowGuid
        {
            get { return "{9E41B7D2-3C5A-4F8E-B16D-72A0C4E9D853}"; }
        }

        protected override string[] Columns
        {
            get { return new[] { "File", "Line", "Column", "Text" }; }
        }

        /// <summary>Reviews the active code document, else the solution's files.</summary>
        public void BrowseStrings()
        {
            Document active = dte.ActiveDocument;
            if (active != null && IsCode(active.FullName))
                Run(new List<string> { active.FullName }, Path.GetFileName(active.FullName));
            else
                Run(SolutionFiles(dte), "Solution");
        }

        protected override void Search()
        {
            BrowseStrings();
        }

        protected override bool CanRefresh
        {
            get { return lastFiles != null; }
        }

        protected override bool Rerun()
        {
            if (lastFiles == null)
                return false;
            Run(lastFiles, lastTitle);
            return true;
        }

        private static bool IsCode(string file)
        {
            return file.EndsWith(".vb", StringComparison.OrdinalIgnoreCase) || file.EndsWith(".cs", StringComparison.OrdinalIgnoreCase);
        }

        private void Run(List<string> files, string title)
        {
            lastFiles = files;
            lastTitle = title;
            var rows = new List<Row>();
            foreach (string file in files)
            {
                bool basic = file.EndsWith(".vb", StringComparison.OrdinalIgnoreCase);
                SyntaxTree tree = basic ? Vb.VisualBasicSyntaxTree.ParseText(Text(dte, file), path: file) : Cs.CSharpSyntaxTree.ParseText(Text(dte, file), path: file);
                int literal = basic ? (int)Vb.SyntaxKind.StringLiteralToken : (int)Cs.SyntaxKind.StringLiteralToken;
                foreach (SyntaxToken token in tree.GetRoot().DescendantTokens().Where(t => t.RawKind == literal))
                {
                    var start = tree.GetLineSpan(token.Span).StartLinePosition;
                    int line = start.Line + 1, column = start.Character + 1;
                    rows.Add(new Row { File = file, Line = line, Column = column, Length = token.Span.Length, Cells = new[] { file, line.ToString(), column.ToString(), token.Text } });
                }
            }
            Show(rows, rows.Count + " string(s) in " + files.Count + " file(s).", title);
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
