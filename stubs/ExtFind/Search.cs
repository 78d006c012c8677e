// Part of the extended find and replace stand-in (see CExtFind.cs): a search and what it finds. The files of its
// scope are read from their open documents where the IDE has them open, else from disk; a replace changes an open
// document's text in the editor (left unsaved, as the IDE's replace does) and writes a closed file back to disk.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using EnvDTE;

namespace ExtFindStandIn
{
    public enum SearchScope
    {
        CurrentDocument,
        OpenDocuments,
        EntireSolution
    }

    public sealed class Match
    {
        public string File;
        public int Line, Column, Length;
        public string Text;
        internal int Index;
    }

    public sealed class Search
    {
        public string Text = "";
        public string Replacement;  // null for a find
        public SearchScope Scope = SearchScope.CurrentDocument;
        public bool MatchCase, WholeWord;

        public override string ToString()
        {
            string scope = Scope == SearchScope.CurrentDocument ? "current document" : Scope == SearchScope.OpenDocuments ? "open documents" : "entire solution";
            return (Replacement == null ? "Find '" + Text + "'" : "Replace '" + Text + "' with '" + Replacement + "'") + " in " + scope;
        }

        /// <summary>Finds the text in the scope's files; with a replacement, replaces every match found.</summary>
        public List<Match> Run(EnvDTE80.DTE2 dte)
        {
            var found = new List<Match>();
            foreach (string file in Files(dte))
            {
                TextDocument document = OpenDocument(dte, file);
                string text = document != null ? document.StartPoint.CreateEditPoint().GetText(document.EndPoint) : File.ReadAllText(file);
                List<Match> matches = Find(file, text);
                found.AddRange(matches);
                if (Replacement == null || matches.Count == 0)
                    continue;
                if (document != null)
                {
                    EditPoint point = document.CreateEditPoint(null);
                    foreach (Match match in Enumerable.Reverse(matches))
                    {
                        point.MoveToLineAndOffset(match.Line, match.Column);
                        point.ReplaceText(match.Length, Replacement, 0);
                    }
                }
                else
                {
                    foreach (Match match in Enumerable.Reverse(matches))
                        text = text.Remove(match.Index, match.Length).Insert(match.Index, Replacement);
                    File.WriteAllText(file, text);
                }
            }
            return found;
        }

        private List<Match> Find(string file, string text)
        {
            var matches = new List<Match>();
            StringComparison comparison = MatchCase ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
            for (int index = text.IndexOf(Text, comparison); index >= 0; index = text.IndexOf(Text, index + Text.Length, comparison))
            {
                if (WholeWord && (IsWordChar(text, index - 1) || IsWordChar(text, index + Text.Length)))
                    continue;
                int lineStart = index == 0 ? 0 : text.LastIndexOf('\n', index - 1) + 1;
                int lineEnd = text.IndexOfAny(new[] { '\r', '\n' }, index);
                matches.Add(new Match
                {
                    File = file,
                    Index = index,
                    Line = text.Take(index).Count(c => c == '\n') + 1,
                    Column = index - lineStart + 1,
                    Length = Text.Length,
                    Text = text.Substring(lineStart, (lineEnd < 0 ? text.Length : lineEnd) - lineStart).Trim()
                });
            }
            return matches;
        }

        private static bool IsWordChar(string text, int index)
        {
            return index >= 0 && index < text.Length && (char.IsLetterOrDigit(text[index]) || text[index] == '_');
        }

        /// <summary>The scope's files: the active document, the open documents, or the files of the solution's projects.</summary>
        private IEnumerable<string> Files(EnvDTE80.DTE2 dte)
        {
            switch (Scope)
            {
                case SearchScope.CurrentDocument:
                    return dte.ActiveDocument == null ? new string[0] : new[] { dte.ActiveDocument.FullName };
                case SearchScope.OpenDocuments:
                    return dte.Documents.Cast<Document>().Select(d => d.FullName).ToList();
                default:
                    var files = new List<string>();
                    foreach (Project project in dte.Solution.Projects)
                        AddFiles(project.ProjectItems, files);
                    return files.Distinct(StringComparer.OrdinalIgnoreCase).ToList();
            }
        }

        private static void AddFiles(ProjectItems items, List<string> files)
        {
            if (items == null)
                return;
            foreach (ProjectItem item in items)
            {
                string file = item.FileCount > 0 ? item.FileNames[1] : null;
                if (file != null && File.Exists(file))
                    files.Add(file);
                AddFiles(item.ProjectItems, files);
                if (item.SubProject != null)
                    AddFiles(item.SubProject.ProjectItems, files);
            }
        }

        /// <summary>The text of the file's open document, or null when the IDE hasn't it open.</summary>
        internal static TextDocument OpenDocument(EnvDTE80.DTE2 dte, string file)
        {
            foreach (Document document in dte.Documents)
                if (string.Equals(document.FullName, file, StringComparison.OrdinalIgnoreCase))
                    return (TextDocument)document.Object("TextDocument");
            return null;
        }
    }
}
