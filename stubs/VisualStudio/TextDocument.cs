// Stand-in for the text of a Visual Studio document (EnvDTE.TextDocument) and its selection (EnvDTE.TextSelection):
// edits through them change the document's text, which Document keeps and saves.
using System;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using EnvDTE;

namespace VisualStudioStandIn
{
    public sealed class TextDocument : ComObject
    {
        internal readonly TextBuffer Buffer;

        /// <summary>The outlining sections collapsed (EditPoint.OutlineSection), from start to end.</summary>
        internal readonly System.Collections.Generic.List<Tuple<EditPoint, EditPoint>> Collapsed = new System.Collections.Generic.List<Tuple<EditPoint, EditPoint>>();

        internal TextDocument(Document document, string text) : base(typeof(EnvDTE.TextDocument), typeof(EnvDTE.TextDocument))
        {
            Document = document;
            Buffer = new TextBuffer(text);
            Selection = new TextSelection(this);
        }

        internal StandInIde Ide
        {
            get { return Document.Ide; }
        }

        public object DTE
        {
            get { return Ide.Proxy; }
        }

        public Document Document { get; }

        public Document Parent
        {
            get { return Document; }
        }

        public TextSelection Selection { get; }

        public EditPoint StartPoint
        {
            get { return new EditPoint(this, 0, typeof(TextPoint)); }
        }

        public EditPoint EndPoint
        {
            get { return new EditPoint(this, Buffer.Text.Length, typeof(TextPoint)); }
        }

        public EditPoint CreateEditPoint(object textPoint)
        {
            return new EditPoint(this, (Of(textPoint) as EditPoint)?.Index ?? 0);
        }

        public string Language
        {
            get { return Document.Language; }
        }

        public string Type
        {
            get { return "Text"; }
        }

        public int IndentSize
        {
            get { return 4; }
        }

        public int TabSize
        {
            get { return 4; }
        }

        /// <summary>
        /// The tags argument is never filled in this stub and keeps whatever the caller passed.
        /// EnvDTE gives back a TextRange for each tagged subexpression of a regular-expression
        /// match instead. Here the replacement simply runs from StartPoint to EndPoint over the
        /// whole text.
        /// </summary>
        public bool ReplacePattern(string pattern, string replace, int vsFindOptionsValue, ref TextRanges tags)
        {
            TextRanges none = null;
            return StartPoint.CreateEditPoint().ReplacePattern(EndPoint, pattern, replace, vsFindOptionsValue, ref none);
        }

        public bool ReplaceText(string findText, string replaceText, int vsFindOptionsValue)
        {
            TextRanges none = null;
            return ReplacePattern(findText, replaceText, vsFindOptionsValue & ~(int)vsFindOptions.vsFindOptionsRegularExpression, ref none);
        }
    }

    public sealed class TextSelection : ComObject
    {
        private readonly TextDocument document;
        private readonly EditPoint anchor, active;

        internal TextSelection(TextDocument document) : base(typeof(EnvDTE.TextSelection), typeof(EnvDTE.TextSelection))
        {
            this.document = document;
            anchor = new EditPoint(document, 0, typeof(VirtualPoint));
            active = new EditPoint(document, 0, typeof(VirtualPoint));
            anchor.MovesPastInsertion = active.MovesPastInsertion = true;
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

        public EditPoint ActivePoint
        {
            get { return new EditPoint(document, active.Index, typeof(VirtualPoint)); }
        }

        public EditPoint AnchorPoint
        {
            get { return new EditPoint(document, anchor.Index, typeof(VirtualPoint)); }
        }

        public EditPoint TopPoint
        {
            get { return new EditPoint(document, Math.Min(anchor.Index, active.Index), typeof(VirtualPoint)); }
        }

        public EditPoint BottomPoint
        {
            get { return new EditPoint(document, Math.Max(anchor.Index, active.Index), typeof(VirtualPoint)); }
        }

        public int TopLine
        {
            get { return Buffer.LineOf(Math.Min(anchor.Index, active.Index)); }
        }

        public int BottomLine
        {
            get { return Buffer.LineOf(Math.Max(anchor.Index, active.Index)); }
        }

        public int CurrentLine
        {
            get { return active.Line; }
        }

        public int CurrentColumn
        {
            get { return active.LineCharOffset; }
        }

        public int AnchorColumn
        {
            get { return anchor.LineCharOffset; }
        }

        public bool IsEmpty
        {
            get { return anchor.Index == active.Index; }
        }

        public bool IsActiveEndGreater
        {
            get { return active.Index > anchor.Index; }
        }

        public string Text
        {
            get { return Buffer.Get(anchor.Index, active.Index); }
            set { Insert(value, (int)vsInsertFlags.vsInsertFlagsCollapseToEnd); }
        }

        /// <summary>
        /// This stub has only stream selection. The getter always gives vsSelectionModeStream and
        /// the setter ignores its value. So setting vsSelectionModeBox changes nothing, unlike
        /// Visual Studio, which switches to a box selection.
        /// </summary>
        public vsSelectionMode Mode
        {
            get { return vsSelectionMode.vsSelectionModeStream; }
            set { }
        }

        /// <summary>Moves the caret; with extend the anchor stays and the text between is selected.</summary>
        internal void MoveTo(int index, bool extend)
        {
            active.Index = index;
            if (!extend)
                anchor.Index = index;
            document.Ide.RaiseSelectionChange();
        }

        public void MoveToPoint(EditPoint point, bool extend)
        {
            MoveTo(point.Index, extend);
        }

        public void MoveToLineAndOffset(int line, int offset, bool extend)
        {
            MoveTo(Buffer.IndexOf(line, offset), extend);
        }

        public void MoveTo(int line, int column, bool extend)
        {
            MoveToLineAndOffset(line, column, extend);
        }

        public void MoveToAbsoluteOffset(int offset, bool extend)
        {
            MoveTo(Buffer.IndexOfAbsoluteOffset(offset), extend);
        }

        public void GotoLine(int line, bool select)
        {
            MoveTo(Buffer.LineStart(line), false);
            if (select)
                MoveTo(line < Buffer.LineCount ? Buffer.LineStart(line + 1) : Buffer.Text.Length, true);
        }

        public void StartOfLine(vsStartOfLineOptions where, bool extend)
        {
            int index = Buffer.LineStart(active.Line);
            if (where == vsStartOfLineOptions.vsStartOfLineOptionsFirstText)
                while (index < Buffer.LineEnd(active.Line) && char.IsWhiteSpace(Buffer.Text[index]))
                    index++;
            MoveTo(index, extend);
        }

        public void EndOfLine(bool extend)
        {
            MoveTo(Buffer.LineEnd(active.Line), extend);
        }

        public void StartOfDocument(bool extend)
        {
            MoveTo(0, extend);
        }

        public void EndOfDocument(bool extend)
        {
            MoveTo(Buffer.Text.Length, extend);
        }

        public void SelectLine()
        {
            GotoLine(active.Line, true);
        }

        public void SelectAll()
        {
            MoveTo(0, false);
            MoveTo(Buffer.Text.Length, true);
        }

        public void Collapse()
        {
            anchor.Index = active.Index;
        }

        public void Cancel()
        {
            Collapse();
        }

        public void SwapAnchor()
        {
            int index = anchor.Index;
            anchor.Index = active.Index;
            active.Index = index;
        }

        public void CharLeft(bool extend, int count)
        {
            MoveTo(Buffer.Move(active.Index, -count), extend);
        }

        public void CharRight(bool extend, int count)
        {
            MoveTo(Buffer.Move(active.Index, count), extend);
        }

        public void LineUp(bool extend, int count)
        {
            MoveTo(Buffer.IndexOf(Math.Max(1, active.Line - count), active.LineCharOffset), extend);
        }

        public void LineDown(bool extend, int count)
        {
            MoveTo(Buffer.IndexOf(Math.Min(Buffer.LineCount, active.Line + count), active.LineCharOffset), extend);
        }

        public void WordLeft(bool extend, int count)
        {
            EditPoint point = active.CreateEditPoint();
            point.WordLeft(count);
            MoveTo(point.Index, extend);
        }

        public void WordRight(bool extend, int count)
        {
            EditPoint point = active.CreateEditPoint();
            point.WordRight(count);
            MoveTo(point.Index, extend);
        }

        /// <summary>Replaces the selected text; vsInsertFlags tell what is selected after.</summary>
        public void Insert(string text, int vsInsertFlagsCollapseToEndValue)
        {
            int start = Math.Min(anchor.Index, active.Index);
            Buffer.Replace(anchor.Index, active.Index, text);
            int end = start + (text ?? "").Length;
            switch ((vsInsertFlags)vsInsertFlagsCollapseToEndValue)
            {
                case vsInsertFlags.vsInsertFlagsCollapseToStart:
                    MoveTo(start, false);
                    break;
                case vsInsertFlags.vsInsertFlagsContainNewText:
                    MoveTo(start, false);
                    MoveTo(end, true);
                    break;
                default:
                    MoveTo(end, false);
                    break;
            }
        }

        public void NewLine(int count)
        {
            string lineBreak = Buffer.Text.Contains("\r\n") || !Buffer.Text.Contains("\n") ? "\r\n" : "\n";
            for (int i = 0; i < count; i++)
                Insert(lineBreak, (int)vsInsertFlags.vsInsertFlagsCollapseToEnd);
        }

        public void Delete(int count)
        {
            if (IsEmpty)
                active.Index = Buffer.Move(active.Index, count);
            Insert("", (int)vsInsertFlags.vsInsertFlagsCollapseToEnd);
        }

        public void DeleteLeft(int count)
        {
            if (IsEmpty)
                active.Index = Buffer.Move(active.Index, -count);
            Insert("", (int)vsInsertFlags.vsInsertFlagsCollapseToEnd);
        }

        public void Backspace(int count)
        {
            DeleteLeft(count);
        }

        public void Indent(int count)
        {
            TopPoint.Indent(BottomPoint, count);
        }

        public void SmartFormat()
        {
            TopPoint.SmartFormat(BottomPoint);
        }

        public void Unindent(int count)
        {
            TopPoint.Unindent(BottomPoint, count);
        }

        /// <summary>Selects the next match after the selection (wrapping at the end of the text).</summary>
        public bool FindText(string pattern, int vsFindOptionsValue)
        {
            bool backwards = (vsFindOptionsValue & (int)vsFindOptions.vsFindOptionsBackwards) != 0;
            int from = backwards ? Math.Min(anchor.Index, active.Index) : Math.Max(anchor.Index, active.Index);
            Match match = EditPoint.Find(Buffer.Text, pattern, vsFindOptionsValue, from)
                ?? EditPoint.Find(Buffer.Text, pattern, vsFindOptionsValue, backwards ? Buffer.Text.Length : 0);
            if (match == null)
                return false;
            MoveTo(match.Index, false);
            MoveTo(match.Index + match.Length, true);
            return true;
        }

        /// <summary>
        /// As with ReplacePattern, tags is never filled here. The search is only FindText over the
        /// current selection, wrapping at the end of the text.
        /// </summary>
        public bool FindPattern(string pattern, int vsFindOptionsValue, ref TextRanges tags)
        {
            return FindText(pattern, vsFindOptionsValue);
        }

        public void Copy()
        {
            if (!IsEmpty)
                Clipboard.SetDataObject(Text, true);
        }

        public void Cut()
        {
            Copy();
            Delete(1);
        }

        public void Paste()
        {
            Insert(Clipboard.GetText(), (int)vsInsertFlags.vsInsertFlagsCollapseToEnd);
        }
    }
}
