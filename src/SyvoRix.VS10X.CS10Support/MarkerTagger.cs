/*
 * Supplies the editor with marker tags for one text view. It shares a per-view MarkerSpansProvider
 * kept in the view's property bag and forwards that provider's TagsChanged, so the editor asks
 * again for tags after a change. GetTags walks the marker kinds in a fixed order and, for each
 * stored span that overlaps the requested spans, yields a tag span of that kind's own tag type.
 * Support.GetOverlappedNssc receives each provider collection by ref, so it can reassign the
 * stored collection while it is being read.
 */
namespace SyvoRix.VS10X.CS10Support
{
	#region Using directives

	using System;
	using System.Collections.Generic;
	using Microsoft.VisualStudio.Text;
	using Microsoft.VisualStudio.Text.Editor;
	using Microsoft.VisualStudio.Text.Tagging;
	using Microsoft.VisualStudio.Utilities;
	using SyvoRix.VS10X.Common;

	#endregion

	public class MarkerTagger : ITagger<TextMarkerTag>
	{
		private MarkerSpansProvider markerSpansProvider;

		public MarkerTagger(ITextView textView)
		{
			try
			{
				// The MarkerSpansProvider instance is kept in the text view properties so that it is a singleton
				// on a per textview basis.
				const string sKey = "MarkerSpansProvider92";
				// GetOrCreateSingletonProperty runs the factory only when the key is absent, so a
				// second tagger for the same view reuses the existing provider and also subscribes
				// to its TagsChanged.
				markerSpansProvider = textView.Properties.GetOrCreateSingletonProperty(sKey, () => new MarkerSpansProvider(textView));

				if (markerSpansProvider != null)
				{
					markerSpansProvider.TagsChanged += spansProvider_TagsChanged;
				}
				else
				{
					Xout.LogInf("MarkerTagger constructor - markerSpansProvider is null");
				}
			}
			catch (Exception exc)
			{
				Xout.LogExc(exc);
			}
		}

		private void spansProvider_TagsChanged(object sender, SnapshotSpanEventArgs e)
		{
			// Copying the delegate to a local first means a handler removed between the null check
			// and the call cannot cause a null invocation.
			var temp = TagsChanged;
			if (temp != null)
				temp(this, e);
		}

		IEnumerable<ITagSpan<TextMarkerTag>> ITagger<TextMarkerTag>.GetTags(NormalizedSnapshotSpanCollection spans)
		{
			// The body is an iterator, so this check runs on first enumeration rather than when
			// GetTags is called; a null or empty request, or a missing provider, yields no tags.
			if (spans == null || spans.Count == 0 || markerSpansProvider == null)
				yield break;

			// Fixup the underlines so that they are in the proper positions to match the spans.
			var snapshot = spans[0].Snapshot;

			// A NormalizedSnapshotSpanCollection holds spans of a single snapshot, so the first
			// span's snapshot serves for all. This block and the eight after it repeat one
			// pattern, each with its own collection and tag type.
			if (markerSpansProvider.NsscExtFind1 != null && markerSpansProvider.NsscExtFind1.Count > 0)
			{
				// EdgeExclusive is passed through for mapping the stored spans; with that mode,
				// text inserted at a span's edge falls outside the span.
				var overlappedNsscExtFind1 = Support.GetOverlappedNssc(ref markerSpansProvider.NsscExtFind1, snapshot, spans, SpanTrackingMode.EdgeExclusive);
				if (overlappedNsscExtFind1 != null)
				{	
					foreach (var span in overlappedNsscExtFind1)
					{
						TagSpan<ExtFind1Tag> ts = null;
						// The construction sits in its own try because C# forbids yield return
						// inside a try that has a catch; a span that fails here is skipped instead
						// of ending the enumeration.
						try
						{
							ts = new TagSpan<ExtFind1Tag>(span, new ExtFind1Tag());
						}
						catch
						{
						}
						if (ts != null)
							yield return ts;
					}
				}
					
			}
			if (markerSpansProvider.NsscExtFind2 != null && markerSpansProvider.NsscExtFind2.Count > 0)
			{
				var overlappedNsscExtFind2 = Support.GetOverlappedNssc(ref markerSpansProvider.NsscExtFind2, snapshot, spans, SpanTrackingMode.EdgeExclusive);
				if (overlappedNsscExtFind2 != null)
				{
					foreach (var span in overlappedNsscExtFind2)
					{
						TagSpan<ExtFind2Tag> ts = null;
						try
						{
							ts = new TagSpan<ExtFind2Tag>(span, new ExtFind2Tag());
						}
						catch { }
						if (ts != null)
							yield return ts;
					}
				}	
			}
			if (markerSpansProvider.NsscFindRefs != null && markerSpansProvider.NsscFindRefs.Count > 0)
			{
				var overlappedNsscFindRefs = Support.GetOverlappedNssc(ref markerSpansProvider.NsscFindRefs, snapshot, spans, SpanTrackingMode.EdgeExclusive);
				if (overlappedNsscFindRefs != null)
				{
					foreach (var span in overlappedNsscFindRefs)
					{
						TagSpan<FindRefsTag> ts = null;
						try
						{
							ts = new TagSpan<FindRefsTag>(span, new FindRefsTag());
						}
						catch { }
						if (ts != null)
							yield return ts;
					}
				}	
			}
			// Code analyzer spans follow the same steps and yield CodeAnalyzerTag.
			if (markerSpansProvider.NsscCodeAnalyzer != null && markerSpansProvider.NsscCodeAnalyzer.Count > 0)
			{
				var overlappedNsscCodeAnalyzer = Support.GetOverlappedNssc(ref markerSpansProvider.NsscCodeAnalyzer, snapshot, spans, SpanTrackingMode.EdgeExclusive);
				if (overlappedNsscCodeAnalyzer != null)
				{
					foreach (var span in overlappedNsscCodeAnalyzer)
					{
						TagSpan<CodeAnalyzerTag> ts = null;
						try
						{
							ts = new TagSpan<CodeAnalyzerTag>(span, new CodeAnalyzerTag());
						}
						catch { }
						if (ts != null)
							yield return ts;
					}
				}
			}
			if (markerSpansProvider.NsscSpellingChecker != null && markerSpansProvider.NsscSpellingChecker.Count > 0)
			{
				var overlappedNsscSpellingChecker = Support.GetOverlappedNssc(ref markerSpansProvider.NsscSpellingChecker, snapshot, spans, SpanTrackingMode.EdgeExclusive);
				if (overlappedNsscSpellingChecker != null)
				{
					foreach (var span in overlappedNsscSpellingChecker)
					{
						TagSpan<SpellingCheckerTag> ts = null;
						try
						{
							ts = new TagSpan<SpellingCheckerTag>(span, new SpellingCheckerTag());
						}
						catch { }
						if (ts != null)
							yield return ts;
					}
				}
			}
			if (markerSpansProvider.NsscReviewStrings != null && markerSpansProvider.NsscReviewStrings.Count > 0)
			{
				var overlappedNsscReviewStrings = Support.GetOverlappedNssc(ref markerSpansProvider.NsscReviewStrings, snapshot, spans, SpanTrackingMode.EdgeExclusive);
				if (overlappedNsscReviewStrings != null)
				{
					foreach (var span in overlappedNsscReviewStrings)
					{
						TagSpan<ReviewStringsTag> ts = null;
						try
						{
							ts = new TagSpan<ReviewStringsTag>(span, new ReviewStringsTag());
						}
						catch { }
						if (ts != null)
							yield return ts;
					}
				}
			}
			if (markerSpansProvider.NsscAutoText != null && markerSpansProvider.NsscAutoText.Count > 0)
			{
				var overlappedNsscAutoText = Support.GetOverlappedNssc(ref markerSpansProvider.NsscAutoText, snapshot, spans, SpanTrackingMode.EdgeExclusive);
				if (overlappedNsscAutoText != null)
				{
					foreach (var span in overlappedNsscAutoText)
					{
						TagSpan<AutoTextTag> ts = null;
						try
						{
							ts = new TagSpan<AutoTextTag>(span, new AutoTextTag());
						}
						catch { }
						if (ts != null)
							yield return ts;
					}
				}
			}
			if (markerSpansProvider.NsscFindBookmarks != null && markerSpansProvider.NsscFindBookmarks.Count > 0)
			{
				var overlappedNsscFindBookmarks = Support.GetOverlappedNssc(ref markerSpansProvider.NsscFindBookmarks, snapshot, spans, SpanTrackingMode.EdgeExclusive);
				if (overlappedNsscFindBookmarks != null)
				{
					foreach (var span in overlappedNsscFindBookmarks)
					{
						TagSpan<FindBookmarksTag> ts = null;
						try
						{
							ts = new TagSpan<FindBookmarksTag>(span, new FindBookmarksTag());
						}
						catch { }
						if (ts != null)
							yield return ts;
					}
				}
			}
			// SuperCopyPaste spans are the last kind yielded in each call.
			if (markerSpansProvider.NsscSuperCopyPaste != null && markerSpansProvider.NsscSuperCopyPaste.Count > 0)
			{
				var overlappedNsscSuperCopyPaste = Support.GetOverlappedNssc(ref markerSpansProvider.NsscSuperCopyPaste, snapshot, spans, SpanTrackingMode.EdgeExclusive);
				if (overlappedNsscSuperCopyPaste != null)
				{
					foreach (var span in overlappedNsscSuperCopyPaste)
					{
						TagSpan<SuperCopyPasteTag> ts = null;
						try
						{
							ts = new TagSpan<SuperCopyPasteTag>(span, new SuperCopyPasteTag());
						}
						catch { }
						if (ts != null)
							yield return ts;
					}
				}
			}
			// Kinds whose collections are null or empty contribute no tags before the sequence
			// ends here.
			yield break;
		}
		/// <summary>
		/// Raised with the provider's own span arguments each time the provider signals a change,
		/// telling the editor which region to tag again.
		/// </summary>
		public event EventHandler<SnapshotSpanEventArgs> TagsChanged;
	}
}
