/*
 * Keeps a separate list of snapshot spans for each marker kind and mirrors each list into a public
 * NormalizedSnapshotSpanCollection, which is rebuilt whenever that list changes. AddSnapshotSpan
 * and Clear choose the list for a kind, update it, rebuild its collection and then raise
 * TagsChanged with the affected span. Kinds that map to a ScrollMapKind also have their additions
 * and clears passed to a scroll map accessor, which is looked up in the text view's property bag.
 * Exceptions in the constructor, AddSnapshotSpan and Clear are logged through Xout.LogExc and not
 * rethrown.
 */
using System;
using System.Collections.Generic;
using Microsoft.VisualStudio.Text;
using Microsoft.VisualStudio.Text.Editor;
using SyvoRix.VS10X.Common;
using SyvoRix.VS10X.ScrollMap;

namespace SyvoRix.VS10X.CS10Support
{
    public class MarkerSpansProvider
    {
        /// <summary>
        /// Each public Nssc field is reassigned to a new collection after its list changes, so
        /// readers should read the field again after TagsChanged instead of keeping an earlier
        /// reference.
        /// </summary>
        public NormalizedSnapshotSpanCollection NsscExtFind1;
        public NormalizedSnapshotSpanCollection NsscExtFind2;
        /// <summary>
        /// The private lists keep spans in insertion order and may hold overlapping or duplicate
        /// spans; the normalized collections built from them are sorted and merge overlapping
        /// spans.
        /// </summary>
        private List<SnapshotSpan> _spansExtFind1;
        private List<SnapshotSpan> _spansExtFind2;

        public NormalizedSnapshotSpanCollection NsscFindRefs;
        private List<SnapshotSpan> _spansFindRefs;

        public NormalizedSnapshotSpanCollection NsscCodeAnalyzer;
        private List<SnapshotSpan> _spansCodeAnalyzer;

        public NormalizedSnapshotSpanCollection NsscSpellingChecker;
        private List<SnapshotSpan> _spansSpellingChecker;

        public NormalizedSnapshotSpanCollection NsscReviewStrings;
        private List<SnapshotSpan> _spansReviewStrings;

        public NormalizedSnapshotSpanCollection NsscAutoText;
        private List<SnapshotSpan> _spansAutoText;

        public NormalizedSnapshotSpanCollection NsscFindBookmarks;
        private List<SnapshotSpan> _spansFindBookmarks;

        public NormalizedSnapshotSpanCollection NsscSuperCopyPaste;
        private List<SnapshotSpan> _spansSuperCopyPaste;

        private ITextView _textView;
        /// <summary>
        /// Set lazily by _GetScrollMapAccessor and stays null until the property is found.
        /// </summary>
        private IScrollMapAccessor _scrollMapAccessor;

        /// <summary>
        /// The lists must be created before _InitNssc, because it builds every collection from
        /// them; after that call no public Nssc field is null, unless something earlier throws.
        /// </summary>
        public MarkerSpansProvider(ITextView textView)
        {
            try {
                _spansExtFind1 = new List<SnapshotSpan>();
                _spansExtFind2 = new List<SnapshotSpan>();
                _spansFindRefs = new List<SnapshotSpan>();
                _spansCodeAnalyzer = new List<SnapshotSpan>();
                _spansSpellingChecker = new List<SnapshotSpan>();
                _spansReviewStrings = new List<SnapshotSpan>();
                _spansAutoText = new List<SnapshotSpan>();
                _spansFindBookmarks = new List<SnapshotSpan>();
                _spansSuperCopyPaste = new List<SnapshotSpan>();
                _textView = textView;
                _InitNssc(MarkerKind.markerNotSpecified);
            }
            catch (Exception e) {
                Xout.LogExc(e);
            }
        }

        /// <summary>
        /// Rebuilds only the collection of the given kind; markerNotSpecified rebuilds all nine,
        /// and a value not listed in the switch changes nothing.
        /// </summary>
        void _InitNssc(MarkerKind markerKind)
        {
            switch (markerKind) {
            case MarkerKind.markerExtFind1:
                NsscExtFind1 = new NormalizedSnapshotSpanCollection(_spansExtFind1);
                break;
            case MarkerKind.markerExtFind2:
                NsscExtFind2 = new NormalizedSnapshotSpanCollection(_spansExtFind2);
                break;
            case MarkerKind.markerFindRefs:
                NsscFindRefs = new NormalizedSnapshotSpanCollection(_spansFindRefs);
                break;
            case MarkerKind.markerCodeAnalyzer:
                NsscCodeAnalyzer = new NormalizedSnapshotSpanCollection(_spansCodeAnalyzer);
                break;
            case MarkerKind.markerSpellingChecker:
                NsscSpellingChecker = new NormalizedSnapshotSpanCollection(_spansSpellingChecker);
                break;
            case MarkerKind.markerReviewStrings:
                NsscReviewStrings = new NormalizedSnapshotSpanCollection(_spansReviewStrings);
                break;
            case MarkerKind.markerAutoText:
                NsscAutoText = new NormalizedSnapshotSpanCollection(_spansAutoText);
                break;
            case MarkerKind.markerFindBookmarks:
                NsscFindBookmarks = new NormalizedSnapshotSpanCollection(_spansFindBookmarks);
                break;
            case MarkerKind.markerSuperCopyPaste:
                NsscSuperCopyPaste = new NormalizedSnapshotSpanCollection(_spansSuperCopyPaste);
                break;
            case MarkerKind.markerNotSpecified:
                NsscExtFind1 = new NormalizedSnapshotSpanCollection(_spansExtFind1);
                NsscExtFind2 = new NormalizedSnapshotSpanCollection(_spansExtFind2);
                NsscFindRefs = new NormalizedSnapshotSpanCollection(_spansFindRefs);
                NsscCodeAnalyzer = new NormalizedSnapshotSpanCollection(_spansCodeAnalyzer);
                NsscSpellingChecker = new NormalizedSnapshotSpanCollection(_spansSpellingChecker);
                NsscReviewStrings = new NormalizedSnapshotSpanCollection(_spansReviewStrings);
                NsscAutoText = new NormalizedSnapshotSpanCollection(_spansAutoText);
                NsscFindBookmarks = new NormalizedSnapshotSpanCollection(_spansFindBookmarks);
                NsscSuperCopyPaste = new NormalizedSnapshotSpanCollection(_spansSuperCopyPaste);
                break;
            }
        }

        /// <summary>
        /// If the view has no property under that key, the field stays null and the lookup is tried
        /// again on the next call, so an accessor added to the view later is still picked up.
        /// </summary>
        IScrollMapAccessor _GetScrollMapAccessor()
        {
            if (_scrollMapAccessor == null) {
                _textView.Properties.TryGetProperty("ScrollMap72", out _scrollMapAccessor);
            }
            return _scrollMapAccessor;
        }

        /// <summary>
        /// Example: adding a FindRefs span that starts at 100 with length 5 appends it to the
        /// FindRefs list, rebuilds NsscFindRefs, raises TagsChanged with that span and calls
        /// AddItem(100, 5, FindRefs) on the scroll map accessor if one exists.
        /// </summary>
        public void AddSnapshotSpan(MarkerKind markerKind, SnapshotSpan ss)
        {
            try {
                // A kind missing from the switch leaves spanList null and scrollMapKind None, so
                // nothing is stored, no event is raised and the scroll map is not touched.
                List<SnapshotSpan> spanList = null;
                ScrollMapKind scrollMapKind = ScrollMapKind.None;
                switch (markerKind) {
                case MarkerKind.markerExtFind1:
                    spanList = _spansExtFind1;
                    scrollMapKind = ScrollMapKind.ExtFind1;
                    break;
                case MarkerKind.markerExtFind2:
                    spanList = _spansExtFind2;
                    scrollMapKind = ScrollMapKind.ExtFind2;
                    break;
                case MarkerKind.markerFindRefs:
                    spanList = _spansFindRefs;
                    scrollMapKind = ScrollMapKind.FindRefs;
                    break;
                case MarkerKind.markerCodeAnalyzer:
                    spanList = _spansCodeAnalyzer;
                    scrollMapKind = ScrollMapKind.CodeAnalyzer;
                    break;
                case MarkerKind.markerSpellingChecker:
                    spanList = _spansSpellingChecker;
                    scrollMapKind = ScrollMapKind.SpellingChecker;
                    break;
                case MarkerKind.markerReviewStrings:
                    spanList = _spansReviewStrings;
                    scrollMapKind = ScrollMapKind.ReviewStrings;
                    break;
                case MarkerKind.markerAutoText:
                    spanList = _spansAutoText;
                    break;
                case MarkerKind.markerFindBookmarks:
                    spanList = _spansFindBookmarks;
                    break;
                case MarkerKind.markerSuperCopyPaste:
                    spanList = _spansSuperCopyPaste;
                    break;
                }
                if (spanList != null) {
                    spanList.Add(ss);
                    // The collection is rebuilt before the event, so handlers that read the Nssc
                    // field already see the new span.
                    _InitNssc(markerKind);
                    OnTagsChanged(ss);
                }
                // None means the kind has no scroll map mirror (auto text, bookmarks, super copy
                // paste). The list is still updated for those kinds.
                if (scrollMapKind != ScrollMapKind.None && _GetScrollMapAccessor() != null) {
                    // The length comes from the span's text, so an empty span is passed to the
                    // scroll map with length 0.
                    _GetScrollMapAccessor().AddItem(ss.Start.Position, ss.GetText().Length, scrollMapKind);
                }
            }
            catch (Exception e) {
                Xout.LogExc(e);
            }
        }

        /// <summary>
        /// Removes every span of one kind, clears that kind's scroll map entries and raises
        /// TagsChanged over the whole current text.
        /// </summary>
        public void Clear(MarkerKind markerKind)
        {
            try {
                List<SnapshotSpan> spanList = null;
                ScrollMapKind scrollMapKind = ScrollMapKind.None;
                switch (markerKind) {
                case MarkerKind.markerExtFind1:
                    spanList = _spansExtFind1;
                    scrollMapKind = ScrollMapKind.ExtFind1;
                    break;
                case MarkerKind.markerExtFind2:
                    spanList = _spansExtFind2;
                    scrollMapKind = ScrollMapKind.ExtFind2;
                    break;
                case MarkerKind.markerFindRefs:
                    spanList = _spansFindRefs;
                    scrollMapKind = ScrollMapKind.FindRefs;
                    break;
                case MarkerKind.markerCodeAnalyzer:
                    spanList = _spansCodeAnalyzer;
                    scrollMapKind = ScrollMapKind.CodeAnalyzer;
                    break;
                case MarkerKind.markerSpellingChecker:
                    spanList = _spansSpellingChecker;
                    scrollMapKind = ScrollMapKind.SpellingChecker;
                    break;
                case MarkerKind.markerReviewStrings:
                    spanList = _spansReviewStrings;
                    scrollMapKind = ScrollMapKind.ReviewStrings;
                    break;
                case MarkerKind.markerAutoText:
                    spanList = _spansAutoText;
                    break;
                case MarkerKind.markerFindBookmarks:
                    spanList = _spansFindBookmarks;
                    break;
                case MarkerKind.markerSuperCopyPaste:
                    spanList = _spansSuperCopyPaste;
                    break;
                }
                // An empty list makes Clear do nothing: no event is raised and the scroll map is
                // not cleared for that kind.
                if (spanList != null && spanList.Count > 0) {
                    // The snapshot is read through the first span before the list is emptied, and
                    // it is the buffer's current snapshot, not the span's own, so the event covers
                    // the text as it is now.
                    var oldSnapshot = spanList[0].Snapshot.TextBuffer.CurrentSnapshot;
                    spanList.Clear();
                    _InitNssc(markerKind);
                    if (scrollMapKind != ScrollMapKind.None && _GetScrollMapAccessor() != null) {
                        _GetScrollMapAccessor().Clear(scrollMapKind);
                    }
                    // A span over the whole snapshot is used because the removed spans may lie
                    // anywhere in the buffer.
                    OnTagsChanged(new SnapshotSpan(oldSnapshot, 0, oldSnapshot.Length));
                }
            }
            catch (Exception e) {
                Xout.LogExc(e);
            }
        }

        /// <summary>
        /// Raised after an add with the added span, and after a clear with a span over the whole
        /// current snapshot.
        /// </summary>
        public event EventHandler<SnapshotSpanEventArgs> TagsChanged;
        void OnTagsChanged(SnapshotSpan ss)
        {
            // Copying the delegate to a local first means a handler removed between the null check
            // and the call cannot cause a null invocation.
            EventHandler<SnapshotSpanEventArgs> handler = TagsChanged;
            if (handler != null) {
                handler(this, new SnapshotSpanEventArgs(ss));
            }
        }
    }
}
