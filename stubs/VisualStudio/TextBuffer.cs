// Stand-in for the text buffer behind a Visual Studio document: the document's current text, its lines, and the
// points (EditPoint, TextPoint, the selection's ends) that stay where they were in the text across edits.
using System;
using System.Collections.Generic;

namespace VisualStudioStandIn
{
    internal sealed class TextBuffer
    {
        private readonly List<WeakReference<EditPoint>> points = new List<WeakReference<EditPoint>>();
        private List<int> lineStarts;

        public TextBuffer(string text)
        {
            Text = text;
        }

        public string Text { get; private set; }

        /// <summary>Raised after every change, with the 1-based first and last lines of the changed text.</summary>
        public event Action<int, int> Changed;

        public int LineCount
        {
            get { return LineStarts.Count; }
        }

        private List<int> LineStarts
        {
            get
            {
                if (lineStarts == null)
                {
                    lineStarts = new List<int> { 0 };
                    for (int i = 0; i < Text.Length; i++)
                        if (Text[i] == '\n' || (Text[i] == '\r' && (i + 1 == Text.Length || Text[i + 1] != '\n')))
                            lineStarts.Add(i + 1);
                }
                return lineStarts;
            }
        }

        /// <summary>The 1-based line that holds the index.</summary>
        public int LineOf(int index)
        {
            int line = LineStarts.BinarySearch(index);
            return line >= 0 ? line + 1 : ~line;
        }

        public int LineStart(int line)
        {
            return LineStarts[Math.Max(1, Math.Min(line, LineCount)) - 1];
        }

        /// <summary>The index where the line's text ends, before its line break.</summary>
        public int LineEnd(int line)
        {
            if (line >= LineCount)
                return Text.Length;
            int end = LineStarts[line] - 1;
            return end > 0 && Text[end] == '\n' && Text[end - 1] == '\r' ? end - 1 : end;
        }

        /// <summary>The index of a 1-based line and column, kept within the text.</summary>
        public int IndexOf(int line, int column)
        {
            if (line > LineCount)
                return Text.Length;
            return Math.Min(LineStart(line) + Math.Max(column, 1) - 1, LineEnd(line));
        }

        /// <summary>EnvDTE's 1-based absolute offset, where a line break counts one character.</summary>
        public int AbsoluteOffset(int index)
        {
            int line = LineOf(index), offset = index - LineStart(line) + 1;
            for (int before = 1; before < line; before++)
                offset += LineEnd(before) - LineStart(before) + 1;
            return offset;
        }

        public int IndexOfAbsoluteOffset(int offset)
        {
            int line = 1;
            while (line < LineCount && LineEnd(line) - LineStart(line) + 1 < offset)
            {
                offset -= LineEnd(line) - LineStart(line) + 1;
                line++;
            }
            return IndexOf(line, offset);
        }

        /// <summary>Moves an index by a count of characters, a line break counting one.</summary>
        public int Move(int index, int count)
        {
            return IndexOfAbsoluteOffset(Math.Max(1, AbsoluteOffset(index) + count));
        }

        public string Get(int start, int end)
        {
            return start <= end ? Text.Substring(start, end - start) : Text.Substring(end, start - end);
        }

        internal void Track(EditPoint point)
        {
            points.Add(new WeakReference<EditPoint>(point));
        }

        /// <summary>Replaces the text between two indexes; the points after it move with the text, and so do the selection's
        /// points where text is inserted at them, as Visual Studio's caret does.</summary>
        public void Replace(int start, int end, string text)
        {
            if (start > end)
            {
                int swap = start;
                start = end;
                end = swap;
            }
            text = text ?? "";
            Text = Text.Substring(0, start) + text + Text.Substring(end);
            lineStarts = null;
            int delta = text.Length - (end - start);
            points.RemoveAll(reference =>
            {
                EditPoint point;
                if (!reference.TryGetTarget(out point))
                    return true;
                if (point.Index >= end && (point.Index > start || point.MovesPastInsertion))
                    point.Index += delta;
                else if (point.Index > start)
                    point.Index = start;
                return false;
            });
            Changed?.Invoke(LineOf(start), LineOf(start + text.Length));
        }
    }
}
