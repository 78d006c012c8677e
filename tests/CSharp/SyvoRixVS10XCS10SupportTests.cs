/*
 * Tests the marker spans of an editor view through minimal fake editor objects. `EditorFake` is a
 * `RealProxy` that answers interface calls by method name from a table of lambdas, so each fake
 * carries only the members the code under test touches. A `MarkerTagger` made on a fake view
 * leaves its `MarkerSpansProvider` in the view's properties, and a recorder stored under
 * "ScrollMap72" logs what is sent to the scroll map. The tests check merging of same-kind spans,
 * tag filtering, per-kind clearing, and a shell view that has no editor view.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using Microsoft.VisualStudio.Text;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Text.Tagging;
using Microsoft.VisualStudio.Utilities;
using SyvoRix.VS10X.CS10Support;
using SyvoRix.VS10X.ScrollMap;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// Answers an interface's calls from a table of member names; an unlisted member throws.
    /// </summary>
    internal sealed class EditorFake : RealProxy
    {
        /// <summary>
        /// Keys are method names as the runtime reports them, so property getters appear as
        /// "get_Name".
        /// </summary>
        private readonly Dictionary<string, Func<object[], object>> _members;
        private EditorFake(Type type, Dictionary<string, Func<object[], object>> members) : base(type) { _members = members; }

        public static T Of<T>(Dictionary<string, Func<object[], object>> members)
        {
            // The transparent proxy is cast to `T`; every use here passes an interface.
            return (T)new EditorFake(typeof(T), members).GetTransparentProxy();
        }

        public override IMessage Invoke(IMessage msg)
        {
            var call = (IMethodCallMessage)msg;
            Func<object[], object> member;
            // The lookup is by name alone, so overloads of one name share a lambda.
            if (!_members.TryGetValue(call.MethodName, out member))
                throw new NotImplementedException(call.MethodName);
            // The lambda's result becomes the return value; no out arguments are passed back, and
            // the call context is carried through.
            return new ReturnMessage(member(call.Args), null, 0, call.LogicalCallContext, call);
        }
    }

    /// <summary>
    /// The marker spans of one view (033) as the marker tagger reads them, mirrored onto the view's
    /// scroll map (037).
    /// </summary>
    public class SyvoRixVS10XCS10SupportTests
    {
        /// <summary>
        /// Each call becomes a string, so a test can compare both the order and the arguments of
        /// the calls in one assertion.
        /// </summary>
        private sealed class ScrollMapRecorder : IScrollMapAccessor
        {
            public readonly List<string> Calls = new List<string>();
            public void AddItem(int start, int length, ScrollMapKind kind) { Calls.Add("add " + kind + " " + start + "," + length); }
            public void Clear(ScrollMapKind kind) { Calls.Add("clear " + kind); }
            public void ShowInfo() { Calls.Add("info"); }
        }

        private static ITextSnapshot Snapshot(string text)
        {
            // The buffer and snapshot point at each other: the buffer's lambda captures
            // `snapshot`, which is assigned only afterwards but is read when the getter runs.
            ITextSnapshot snapshot = null;
            ITextBuffer buffer = EditorFake.Of<ITextBuffer>(new Dictionary<string, Func<object[], object>> { { "get_CurrentSnapshot", a => snapshot } });
            // `GetText` receives a `Span` and returns that substring, and `Length` is the text
            // length.
            snapshot = EditorFake.Of<ITextSnapshot>(new Dictionary<string, Func<object[], object>>
            {
                { "get_Length", a => text.Length },
                { "get_TextBuffer", a => buffer },
                { "GetText", a => text.Substring(((Span)a[0]).Start, ((Span)a[0]).Length) },
            });
            return snapshot;
        }

        private static ITextView View(PropertyCollection properties)
        {
            return EditorFake.Of<ITextView>(new Dictionary<string, Func<object[], object>> { { "get_Properties", a => properties } });
        }

        [Fact]
        public void MarkersAreMergedTaggedAndMirroredOntoTheScrollMap()
        {
            ITextSnapshot snapshot = Snapshot("int a = 1; int b = 2; int c = 3;");
            var properties = new PropertyCollection();
            var scrollMap = new ScrollMapRecorder();
            // The recorder is stored under the key the provider looks up for its scroll map.
            properties["ScrollMap72"] = scrollMap;
            ITextView view = View(properties);
            ITagger<TextMarkerTag> tagger = new MarkerTagger(view);
            // Making the tagger is what puts the provider into the view's properties under this
            // key.
            var provider = properties.GetProperty<MarkerSpansProvider>("MarkerSpansProvider92");
            var changes = new List<Span>();
            tagger.TagsChanged += (s, e) => changes.Add(e.Span.Span);

            // [4,9) and [8,12) overlap, so these two ExtFind1 spans merge; the FindRefs span
            // [26,27) stays apart.
            provider.AddSnapshotSpan(MarkerKind.markerExtFind1, new SnapshotSpan(snapshot, 4, 5));
            provider.AddSnapshotSpan(MarkerKind.markerExtFind1, new SnapshotSpan(snapshot, 8, 4));
            provider.AddSnapshotSpan(MarkerKind.markerFindRefs, new SnapshotSpan(snapshot, 26, 1));

            // The merged span starts at 4 and ends at 12, giving `Span(4, 8)`.
            Assert.Equal(new[] { new Span(4, 8) }, provider.NsscExtFind1.Select(s => s.Span));
            // The scroll map receives each span as it was added, unmerged, with its kind.
            Assert.Equal(new[] { "add ExtFind1 4,5", "add ExtFind1 8,4", "add FindRefs 26,1" }, scrollMap.Calls);
            // `TagsChanged` is raised once for each added span, covering only that span.
            Assert.Equal(new[] { new Span(4, 5), new Span(8, 4), new Span(26, 1) }, changes);

            // Only markers that overlap the requested span come back, each as its kind's tag.
            var tags = tagger.GetTags(new NormalizedSnapshotSpanCollection(new SnapshotSpan(snapshot, 0, 20))).ToList();
            // The range [0,20) overlaps the ExtFind1 span [4,12) but not the FindRefs span at 26.
            Assert.Single(tags);
            Assert.IsType<ExtFind1Tag>(tags[0].Tag);
            Assert.Equal(new Span(4, 8), tags[0].Span.Span);
            // Over the whole text both marker kinds are returned, one tag each.
            Assert.Equal(2, tagger.GetTags(new NormalizedSnapshotSpanCollection(new SnapshotSpan(snapshot, 0, snapshot.Length))).Count());
        }

        [Fact]
        public void ClearDropsOneKindAndLeavesTheOthers()
        {
            ITextSnapshot snapshot = Snapshot("abcdefghij");
            var properties = new PropertyCollection();
            var scrollMap = new ScrollMapRecorder();
            properties["ScrollMap72"] = scrollMap;
            // The provider is built directly on the view, without a tagger.
            var provider = new MarkerSpansProvider(View(properties));
            var changes = new List<Span>();
            provider.TagsChanged += (s, e) => changes.Add(e.Span.Span);
            provider.AddSnapshotSpan(MarkerKind.markerCodeAnalyzer, new SnapshotSpan(snapshot, 1, 2));
            provider.AddSnapshotSpan(MarkerKind.markerAutoText, new SnapshotSpan(snapshot, 5, 2));
            // The records from the setup calls are emptied so that only the effects of `Clear`
            // remain.
            changes.Clear();
            scrollMap.Calls.Clear();

            provider.Clear(MarkerKind.markerCodeAnalyzer);
            // A kind that has no spans changes nothing and raises nothing.
            provider.Clear(MarkerKind.markerSpellingChecker);

            Assert.Empty(provider.NsscCodeAnalyzer);
            Assert.Single(provider.NsscAutoText);
            // Only the kind that held spans reaches the scroll map.
            Assert.Equal(new[] { "clear CodeAnalyzer" }, scrollMap.Calls);
            // One change is raised, covering the whole ten-character text.
            Assert.Equal(new[] { new Span(0, 10) }, changes);
        }

        [Fact]
        public void AMarkerForAShellViewWithoutAnEditorViewIsOnlyLogged()
        {
            // The view gives no editor view (it is no IVsUserData): adding and clearing markers there
            // are logged through OutputDebugString, and the marker job goes on.
            var service = new MarkerSpansControllerService();
            // The fake has an empty member table, and the test has no assertions: it passes as
            // long as neither call lets an exception escape.
            var vsTextView = EditorFake.Of<Microsoft.VisualStudio.TextManager.Interop.IVsTextView>(new Dictionary<string, Func<object[], object>>());
            service.AddMarker(MarkerKind.markerSpellingChecker, vsTextView, 0, 0, 0, 3);
            service.ClearMarkersOfAKind(MarkerKind.markerSpellingChecker, vsTextView);
        }
    }
}
