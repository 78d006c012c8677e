/*
 * Tests the code marker of one view, using fakes for the snapshot, buffer, selection and view. The
 * selection fake reads a captured variable, so each reassignment changes what the next highlight
 * call sees. The tagger provider is made by reflection through its non-public constructor, and its
 * marker is taken from the view property "YellowMarker82". The test checks that a new highlight
 * replaces overlapping marks of any colour, that unhighlighting removes the marks a selection
 * touches, and that the provider hands back the same tagger for the view.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.VisualStudio.Text;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Text.Tagging;
using Microsoft.VisualStudio.Utilities;
using SyvoRix.VS10X.Common;
using SyvoRix.VS10X.CodeMarker;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The code marker of one view (031), made by its tagger provider as the editor makes it and
    /// reached through the view property that YellowMarkerService reads.
    /// </summary>
    public class SyvoRixVS10XCodeMarkerTests
    {
        [Fact]
        public void MarkingReplacesOverlappingMarksAndUnmarkingRemovesThem()
        {
            const string text = "int a = 1; int b = 2; int c = 3;";
            ITextSnapshot snapshot = null;
            // A tracking span rebuilds its original `Span` on whatever snapshot it is given, so no
            // text edits are modeled.
            snapshot = EditorFake.Of<ITextSnapshot>(new Dictionary<string, Func<object[], object>>
            {
                { "get_Length", a => text.Length },
                { "CreateTrackingSpan", a => EditorFake.Of<ITrackingSpan>(new Dictionary<string, Func<object[], object>> { { "GetSpan", b => new SnapshotSpan((ITextSnapshot)b[0], (Span)a[0]) } }) },
            });
            // Each read of `Properties` returns a new collection, so nothing stored on this buffer
            // is kept between reads.
            ITextBuffer buffer = EditorFake.Of<ITextBuffer>(new Dictionary<string, Func<object[], object>> { { "get_Properties", a => new PropertyCollection() } });
            var selection = new NormalizedSnapshotSpanCollection(new SnapshotSpan(snapshot, 0, 9));
            // The lambda reads `selection` when it is called, not when it is created.
            ITextSelection textSelection = EditorFake.Of<ITextSelection>(new Dictionary<string, Func<object[], object>> { { "get_SelectedSpans", a => selection } });
            var properties = new PropertyCollection();
            ITextView view = EditorFake.Of<ITextView>(new Dictionary<string, Func<object[], object>>
            {
                { "get_Properties", a => properties },
                { "get_TextBuffer", a => buffer },
                { "get_Selection", a => textSelection },
            });
            var provider = (IViewTaggerProvider)Activator.CreateInstance(Type.GetType("SyvoRix.VS10X.CodeMarker.CodeMarkerTaggerProvider, SyvoRix.VS10X.CodeMarker", true), true);
            ITagger<TextMarkerTag> tagger = provider.CreateTagger<TextMarkerTag>(view, buffer);
            var marker = properties.GetProperty<ICodeMarkerAccessor>("YellowMarker82");
            var all = new NormalizedSnapshotSpanCollection(new SnapshotSpan(snapshot, 0, text.Length));
            // Each tag is rendered as its type name and its half-open range, such as
            // "VS10xCodeMarkerCyan [22..27)".
            Func<string[]> tags = () => tagger.GetTags(all).Select(t => t.Tag.Type + " " + t.Span.Span).ToArray();

            marker.HighlightSelection(HighlightColor.Yellow);
            selection = new NormalizedSnapshotSpanCollection(new SnapshotSpan(snapshot, 22, 5));
            marker.HighlightSelection(HighlightColor.Cyan);
            selection = new NormalizedSnapshotSpanCollection(new SnapshotSpan(snapshot, 4, 10));
            // Green [4,14) overlaps yellow [0,9), so yellow is dropped; cyan [22,27) does not
            // overlap and stays.
            marker.HighlightSelection(HighlightColor.Green);
            Assert.Equal(new[] { "VS10xCodeMarkerCyan [22..27)", "VS10xCodeMarkerGreen [4..14)" }, tags());

            selection = new NormalizedSnapshotSpanCollection(new SnapshotSpan(snapshot, 25, 1));
            // The selection [25,26) lies inside cyan, so cyan is removed, while green is
            // untouched.
            marker.UnhighlightSelection();
            Assert.Equal(new[] { "VS10xCodeMarkerGreen [4..14)" }, tags());
            // A second request for the same view returns the tagger made first.
            Assert.Same(tagger, provider.CreateTagger<TextMarkerTag>(view, buffer));
        }
    }
}
