/*
 * Puts a narrow strip beside the vertical scrollbar with one short coloured mark for each recorded
 * text position. The provider finds the view's scrollbar and hands it to the margin. The margin
 * publishes itself in the view's properties and keeps a list of tracking spans paired with a kind.
 * AddItem and Clear change that list, and every change, text edit or scrollbar track change
 * rebuilds all marks from scratch. Dispose detaches the handlers and removes the property again.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Composition;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;

using Microsoft.VisualStudio.Text;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Utilities;

using SyvoRix.VS10X.Common;

namespace SyvoRix.VS10X.ScrollMap
{
    /// <summary>
    /// Places the scroll map to the left of the editor's vertical scrollbar.
    /// </summary>
    [Export(typeof(IWpfTextViewMarginProvider))]
    [Name(ScrollMapMargin.MarginName)]
    [MarginContainer(PredefinedMarginNames.VerticalScrollBarContainer)]
    [Order(Before = PredefinedMarginNames.VerticalScrollBar)]
    [ContentType("code")]
    [TextViewRole(PredefinedTextViewRoles.Document)]
    internal sealed class ScrollMapMarginProvider : IWpfTextViewMarginProvider
    {
        public IWpfTextViewMargin CreateMargin(IWpfTextViewHost wpfTextViewHost, IWpfTextViewMargin marginContainer)
        {
            // The cast gives null when the container has no such margin or a different type; the
            // margin is still created, but it then draws nothing.
            var scrollBar = marginContainer.GetTextViewMargin(PredefinedMarginNames.VerticalScrollBar) as IVerticalScrollBar;
            return new ScrollMapMargin(wpfTextViewHost.TextView, scrollBar);
        }
    }

    /// <summary>
    /// Draws one mark per item at the scrollbar height of its position, coloured by kind. It is
    /// kept in the view's properties under "ScrollMap72", where ScrollMapService and the marker
    /// spans provider find it.
    /// </summary>
    internal sealed class ScrollMapMargin : Canvas, IWpfTextViewMargin, IScrollMapAccessor
    {
        public const string MarginName = "VS10xScrollMap";
        /// <summary>
        /// Also used as the width of each mark, so the marks fill the strip.
        /// </summary>
        private const double MarginWidth = 6.0;

        private readonly IWpfTextView _textView;
        private readonly IVerticalScrollBar _scrollBar;
        /// <summary>
        /// Duplicates are allowed, and each entry is drawn as its own mark.
        /// </summary>
        private readonly List<KeyValuePair<ITrackingSpan, ScrollMapKind>> _items = new List<KeyValuePair<ITrackingSpan, ScrollMapKind>>();
        private bool _isDisposed;

        public ScrollMapMargin(IWpfTextView textView, IVerticalScrollBar scrollBar)
        {
            _textView = textView;
            _scrollBar = scrollBar;
            Width = MarginWidth;
            ClipToBounds = true;
            // The indexer overwrites any earlier value under this key, so the last margin created
            // for the view is the one other code finds.
            _textView.Properties["ScrollMap72"] = this;
            _textView.LayoutChanged += _OnLayoutChanged;
            if (_scrollBar != null)
                _scrollBar.TrackSpanChanged += _OnTrackSpanChanged;
        }

        public void AddItem(int start, int length, ScrollMapKind kind)
        {
            ITextSnapshot snapshot = _textView.TextSnapshot;
            // Start and length are offsets in the current snapshot, and a range past its end makes
            // CreateTrackingSpan throw. Edge-exclusive tracking keeps text typed right at either
            // edge outside the span.
            _items.Add(new KeyValuePair<ITrackingSpan, ScrollMapKind>(snapshot.CreateTrackingSpan(start, length, SpanTrackingMode.EdgeExclusive), kind));
            // Each add rebuilds every mark.
            _Redraw();
        }

        public void Clear(ScrollMapKind kind)
        {
            // Removes every item of that kind; with none present it still redraws.
            _items.RemoveAll(i => i.Value == kind);
            _Redraw();
        }

        public void ShowInfo()
        {
            // One line per kind, in order of first appearance, using the enum name. For example,
            // two FindRefs items and then one CodeAnalyzer item give "FindRefs: 2" and
            // "CodeAnalyzer: 1".
            string counts = string.Join("\n", _items.GroupBy(i => i.Value).Select(g => g.Key + ": " + g.Count()));
            MessageBox.Show(
                "VS10x Scroll Map shows, left of the vertical scrollbar, where CodeSMART extended find, find references, " +
                "code analyzer, spelling checker and review strings results are in this document.\n\n" +
                (counts.Length > 0 ? counts : "No items in this document."),
                "VS10x Scroll Map", MessageBoxButton.OK, MessageBoxImage.Information);
        }

        private void _OnLayoutChanged(object sender, TextViewLayoutChangedEventArgs e)
        {
            // Scrolling also raises LayoutChanged but keeps the snapshot, and marks depend only on
            // text positions, so only edits need a redraw here.
            if (e.NewSnapshot != e.OldSnapshot)
                _Redraw();
        }

        /// <summary>
        /// A change of the scrollbar's track moves every y coordinate, so all marks are placed
        /// again.
        /// </summary>
        private void _OnTrackSpanChanged(object sender, EventArgs e)
        {
            _Redraw();
        }

        private void _Redraw()
        {
            // Clears first so that stale marks vanish even when there is no scrollbar to place new
            // ones.
            Children.Clear();
            if (_scrollBar == null)
                return;
            ITextSnapshot snapshot = _textView.TextSnapshot;
            foreach (var item in _items)
            {
                // Maps the tracked span onto the current text, so marks follow edits made since
                // the item was added.
                SnapshotSpan span = item.Key.GetSpan(snapshot);
                var mark = new Rectangle { Width = MarginWidth, Height = 3.0, Fill = _GetBrush(item.Value) };
                // Only the span start is used. The 3-pixel mark is centred on it: a start at y =
                // 100 gives a mark from 99 to 102.
                Canvas.SetTop(mark, _scrollBar.GetYCoordinateOfBufferPosition(span.Start) - 1.0);
                Children.Add(mark);
            }
        }

        private static Brush _GetBrush(ScrollMapKind kind)
        {
            switch (kind)
            {
                case ScrollMapKind.ExtFind1: return Brushes.LimeGreen;
                case ScrollMapKind.ExtFind2: return Brushes.Gold;
                case ScrollMapKind.FindRefs: return Brushes.DarkCyan;
                case ScrollMapKind.CodeAnalyzer: return Brushes.Red;
                case ScrollMapKind.SpellingChecker: return Brushes.DarkGreen;
                case ScrollMapKind.ReviewStrings: return Brushes.Blue;
                // Any other kind is drawn grey.
                default: return Brushes.Gray;
            }
        }

        public FrameworkElement VisualElement
        {
            get { return this; }
        }

        public double MarginSize
        {
            // Zero until WPF has laid out the canvas.
            get { return ActualWidth; }
        }

        public bool Enabled
        {
            get { return true; }
        }

        public ITextViewMargin GetTextViewMargin(string marginName)
        {
            // Answers only for its own name.
            return marginName == MarginName ? this : null;
        }

        public void Dispose()
        {
            // The flag makes repeated Dispose calls do nothing.
            if (_isDisposed)
                return;
            _isDisposed = true;
            _textView.LayoutChanged -= _OnLayoutChanged;
            if (_scrollBar != null)
                _scrollBar.TrackSpanChanged -= _OnTrackSpanChanged;
            // Removes the key so that lookups no longer reach a disposed margin.
            _textView.Properties.RemoveProperty("ScrollMap72");
        }
    }
}
