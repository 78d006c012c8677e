// Stand-in for Visual Studio's points in a document's text (EnvDTE.TextPoint, EditPoint, VirtualPoint): a place
// in the text that stays with it across edits, and the edits and searches that start there.
using System;
using System.Text.RegularExpressions;
using EnvDTE;

namespace VisualStudioStandIn
{
    /// <summary>
    /// Keeps a point in a TextDocument as a character index that the buffer tracks across edits,
    /// and carries out moves, edits and regular-expression searches from there.
    /// </summary>
    public sealed class EditPoint : ComObject
    {
        private readonly TextDocument document;
        internal int Index;

        /// <summary>A point of the selection (the caret, the anchor): an insertion where it stands leaves it after the text.</summary>
        internal bool MovesPastInsertion;

        internal EditPoint(TextDocument document, int index, Type type = null)
            : base(type ?? typeof(EnvDTE.EditPoint), typeof(EnvDTE.EditPoint), typeof(EnvDTE80.EditPoint2), typeof(VirtualPoint))
        {
            this.document = document;
            Index = index;
            document.Buffer.Track(this);
        }

        private TextBuffer Buffer
        {
            get { return document.Buffer; }
        }

        public object DTE
        {
            get { return document.Ide.Proxy; }
        }

        public TextDocument Parent
        {
            get { return document; }
        }

        public int Line
        {
            get { return Buffer.LineOf(Index); }
        }

        public int LineCharOffset
        {
            get { return Index - Buffer.LineStart(Line) + 1; }
        }

        /// <summary>
        /// Equals LineCharOffset in this stub, so a tab counts as one column, where Visual Studio
        /// counts display columns out to tab stops.
        /// </summary>
        public int DisplayColumn
        {
            get { return LineCharOffset; }
        }

        /// <summary>
        /// Equals LineCharOffset here, because this stub keeps no virtual space past a line's end,
        /// unlike Visual Studio's virtual points.
        /// </summary>
        public int VirtualCharOffset
        {
            get { return LineCharOffset; }
        }

        public int AbsoluteCharOffset
        {
            get { return Buffer.AbsoluteOffset(Index); }
        }

        public bool AtStartOfDocument
        {
            get { return Index == 0; }
        }

        public bool AtEndOfDocument
        {
            get { return Index == Buffer.Text.Length; }
        }

        public bool AtStartOfLine
        {
            get { return Index == Buffer.LineStart(Line); }
        }

        public bool AtEndOfLine
        {
            get { return Index == Buffer.LineEnd(Line); }
        }

        public int LineLength
        {
            get { return Buffer.LineEnd(Line) - Buffer.LineStart(Line); }
        }

        public bool EqualTo(EditPoint point)
        {
            return Index == point.Index;
        }

        public bool LessThan(EditPoint point)
        {
            return Index < point.Index;
        }

        public bool GreaterThan(EditPoint point)
        {
            return Index > point.Index;
        }

        /// <summary>
        /// Returns true and shows nothing in this stub, where Visual Studio scrolls the view to
        /// bring the point into sight.
        /// </summary>
        public bool TryToShow(vsPaneShowHow how, object pointOrCount = null)
        {
            return true;
        }

        public EditPoint CreateEditPoint()
        {
            return new EditPoint(document, Index);
        }

        public object CodeElement(vsCMElement scope)
        {
            return document.Document.CodeModel?.ElementAt(Index, scope);
        }

        public void CharLeft(int count)
        {
            Index = Buffer.Move(Index, -count);
        }

        public void CharRight(int count)
        {
            Index = Buffer.Move(Index, count);
        }

        public void StartOfLine()
        {
            Index = Buffer.LineStart(Line);
        }

        public void EndOfLine()
        {
            Index = Buffer.LineEnd(Line);
        }

        public void StartOfDocument()
        {
            Index = 0;
        }

        public void EndOfDocument()
        {
            Index = Buffer.Text.Length;
        }

        public void LineUp(int count)
        {
            MoveToLineAndOffset(Math.Max(1, Line - count), LineCharOffset);
        }

        public void LineDown(int count)
        {
            MoveToLineAndOffset(Math.Min(Buffer.LineCount, Line + count), LineCharOffset);
        }

        public void WordLeft(int count)
        {
            for (int i = 0; i < count; i++)
                Index = Regex.Match(Buffer.Text.Substring(0, Index), @"(\w+|[^\w\s]+)\s*$|\s+$").Index;
        }

        public void WordRight(int count)
        {
            for (int i = 0; i < count && Index < Buffer.Text.Length; i++)
            {
                Match word = new Regex(@"\G(\w+|[^\w\s]+|(?=\s))[ \t]*(\r\n|\n|\r)?").Match(Buffer.Text, Index);
                Index += Math.Max(1, word.Length);
            }
        }

        public void MoveToPoint(EditPoint point)
        {
            Index = point.Index;
        }

        public void MoveToLineAndOffset(int line, int offset)
        {
            Index = Buffer.IndexOf(line, offset);
        }

        public void MoveToAbsoluteOffset(int offset)
        {
            Index = Buffer.IndexOfAbsoluteOffset(offset);
        }

        /// <summary>The index that a point or a count of characters from here stands for.</summary>
        private int Other(object pointOrCount)
        {
            EditPoint point = Of(pointOrCount) as EditPoint;
            return point != null ? point.Index : Buffer.Move(Index, Convert.ToInt32(pointOrCount));
        }

        public string GetText(object pointOrCount)
        {
            return Buffer.Get(Index, Other(pointOrCount));
        }

        /// <summary>Collapses the text from here to the point (or a count of characters): the document keeps it as collapsed.</summary>
        public void OutlineSection(object pointOrCount)
        {
            int other = Other(pointOrCount);
            document.Collapsed.Add(Tuple.Create(new EditPoint(document, Math.Min(Index, other)), new EditPoint(document, Math.Max(Index, other))));
        }

        public string GetLines(int start, int exclusiveEnd)
        {
            return Buffer.Get(Buffer.LineStart(start), Buffer.LineEnd(exclusiveEnd - 1));
        }

        /// <summary>Inserts the text here; this point moves to its end.</summary>
        public void Insert(string text)
        {
            int start = Index;
            Buffer.Replace(start, start, text);
            Index = start + (text ?? "").Length;
        }

        public void Delete(object pointOrCount)
        {
            Buffer.Replace(Index, Other(pointOrCount), "");
        }

        /// <summary>
        /// The flags are ignored in this stub, where Visual Studio's options can keep markers,
        /// normalize newlines or format the new text.
        /// </summary>
        public void ReplaceText(object pointOrCount, string text, int flags)
        {
            int start = Math.Min(Index, Other(pointOrCount));
            Buffer.Replace(Index, Other(pointOrCount), text);
            Index = start;
        }

        public void Indent(EditPoint point, int count)
        {
            ForLines(point, (line, start) => Buffer.Replace(start, start, new string(' ', document.IndentSize * count)));
        }

        public void Unindent(EditPoint point, int count)
        {
            ForLines(point, (line, start) =>
            {
                int end = start;
                while (end < Buffer.LineEnd(line) && end - start < document.IndentSize * count && (Buffer.Text[end] == ' ' || Buffer.Text[end] == '\t'))
                    end++;
                Buffer.Replace(start, end, "");
            });
        }

        /// <summary>Indents the lines from here to the point as the code's nesting asks (blank lines stay).</summary>
        public void SmartFormat(EditPoint point)
        {
            ForLines(point, (line, start) =>
            {
                int end = start;
                while (end < Buffer.LineEnd(line) && (Buffer.Text[end] == ' ' || Buffer.Text[end] == '\t'))
                    end++;
                CodeModel model = document.Document.CodeModel;
                if (end < Buffer.LineEnd(line) && model != null)
                    Buffer.Replace(start, end, new string(' ', model.Depth(end) * document.IndentSize));
            });
        }

        private void ForLines(EditPoint point, Action<int, int> action)
        {
            int first = Line, last = point == null ? Line : point.Line;
            for (int line = Math.Min(first, last); line <= Math.Max(first, last); line++)
                action(line, Buffer.LineStart(line));
        }

        /// <summary>
        /// The direction is ignored in this stub, which always deletes spaces and tabs on both
        /// sides, where Visual Studio's vertical option deletes blank lines.
        /// </summary>
        public void DeleteWhitespace(vsWhitespaceOptions direction)
        {
            int start = Index, end = Index;
            while (start > 0 && (Buffer.Text[start - 1] == ' ' || Buffer.Text[start - 1] == '\t'))
                start--;
            while (end < Buffer.Text.Length && (Buffer.Text[end] == ' ' || Buffer.Text[end] == '\t'))
                end++;
            Buffer.Replace(start, end, "");
        }

        public void PadToColumn(int column)
        {
            if (LineCharOffset < column)
                Insert(new string(' ', column - LineCharOffset));
        }

        /// <summary>Finds the pattern from here on; this point moves to the match and endPoint to its end.</summary>
        public bool FindPattern(string pattern, int vsFindOptionsValue, ref EditPoint endPoint, ref TextRanges tags)
        {
            // Tags is never filled in this stub, here or in ReplacePattern, where Visual Studio
            // returns the tagged subexpressions there.
            Match match = Find(Buffer.Text, pattern, vsFindOptionsValue, Index);
            if (match == null)
                return false;
            Index = match.Index;
            if (endPoint == null)
                endPoint = new EditPoint(document, match.Index + match.Length);
            else
                endPoint.Index = match.Index + match.Length;
            return true;
        }

        public bool ReplacePattern(EditPoint point, string pattern, string replace, int vsFindOptionsValue, ref TextRanges tags)
        {
            int start = Math.Min(Index, point.Index), end = Math.Max(Index, point.Index);
            string text = Buffer.Get(start, end);
            string changed = Pattern(pattern, vsFindOptionsValue).Replace(text, (vsFindOptionsValue & (int)vsFindOptions.vsFindOptionsRegularExpression) != 0 ? replace : replace.Replace("$", "$$"));
            if (changed == text)
                return false;
            Buffer.Replace(start, end, changed);
            return true;
        }

        internal static Regex Pattern(string pattern, int options)
        {
            string expression = (options & (int)vsFindOptions.vsFindOptionsRegularExpression) != 0 ? pattern : Regex.Escape(pattern);
            // A whole word begins and ends at no word's middle: only an end that is a word character needs a non-word neighbour.
            if ((options & (int)vsFindOptions.vsFindOptionsMatchWholeWord) != 0 && pattern.Length > 0)
                expression = (Regex.IsMatch(pattern.Substring(0, 1), @"\w") ? @"(?<!\w)" : "") + expression + (Regex.IsMatch(pattern.Substring(pattern.Length - 1), @"\w") ? @"(?!\w)" : "");
            return new Regex(expression, (options & (int)vsFindOptions.vsFindOptionsMatchCase) != 0 ? RegexOptions.Multiline : RegexOptions.Multiline | RegexOptions.IgnoreCase);
        }

        /// <summary>The first match from an index on, or backwards before it; null where there is none.</summary>
        internal static Match Find(string text, string pattern, int options, int from)
        {
            Regex regex = Pattern(pattern, options);
            if ((options & (int)vsFindOptions.vsFindOptionsBackwards) != 0)
            {
                Match last = null;
                for (Match match = regex.Match(text); match.Success && match.Index < from; match = match.NextMatch())
                    last = match;
                return last;
            }
            Match next = regex.Match(text, (options & (int)vsFindOptions.vsFindOptionsFromStart) != 0 ? 0 : from);
            return next.Success ? next : null;
        }
    }
}
