/*
 * Implements the marker service by pairing WPF text views with MarkerSpansProvider objects that
 * hold the marked spans per kind. AddMarker turns a legacy IVsTextView into its WPF view, gets the
 * provider through Support.TryGetObjectFromTextView, converts the line and column pairs into a
 * snapshot span and stores it. ClearMarkersOfAKind and the two ClearAll methods act only on
 * providers found in the dictionary. Every public method logs and swallows exceptions instead of
 * passing them to the caller.
 */
namespace SyvoRix.VS10X.CS10Support
{
	using System;
	using Microsoft.VisualStudio.Shell.Interop;
	using Microsoft.VisualStudio.TextManager.Interop;
	using Microsoft.VisualStudio.Text.Editor;
	using Microsoft.VisualStudio.Text;
	using Microsoft.VisualStudio.Utilities;
	using System.Collections.Generic;
	using SyvoRix.VS10X.Common;

	/// <summary>
	/// markerNotSpecified is 0 and the other kinds count up from 1 in declaration order;
	/// MarkerTagger reads one span collection for each kind from markerExtFind1 to
	/// markerSuperCopyPaste.
	/// </summary>
	public enum MarkerKind { markerNotSpecified = 0, markerExtFind1, markerExtFind2, markerFindRefs, markerCodeAnalyzer,
		markerSpellingChecker, markerReviewStrings, markerAutoText, markerFindBookmarks, markerSuperCopyPaste };

	public class MarkerSpansControllerService : IMarkerSpansControllerService
	{
		/// <summary>
		/// Keyed by WPF view instance; AddMarker passes this dictionary to
		/// Support.TryGetObjectFromTextView, and the clear methods look providers up here.
		/// </summary>
		private Dictionary<IWpfTextView, MarkerSpansProvider> _spanListProviders;

		public MarkerSpansControllerService()
		{
			try
			{
				_spanListProviders = new Dictionary<IWpfTextView, MarkerSpansProvider>();
			}
			catch (Exception exc) { Xout.LogExc(exc); }
		}
		public void ClearMarkersOfAKind(MarkerKind markerKind, IVsTextView vstextView)
		{
			try
			{
				if(vstextView == null)
					return;
				var textView = Support.GetWpfTextView(vstextView);
				if(textView != null)
				{
					MarkerSpansProvider markerSpansProvider = null;
					// A view with no entry has no provider to clear, so this case only logs.
					if (_spanListProviders.TryGetValue(textView, out markerSpansProvider) == true)
					{
						markerSpansProvider.Clear(markerKind);
					}
					else
					{
						Xout.LogInf("CleaMarkersOfAKind - could not get markerSpansProvider");
					}
				}
				else
				{
					Xout.LogInf("ClearMarkersOfAKind - textView is null");
				}
			}
			catch (Exception exc) { Xout.LogExc(exc); }
		}
		public void ClearAllMarkersOfAKind(MarkerKind markerKind)
		{
			try
			{
				foreach(var item in _spanListProviders)
				{
					var markerSpansProvider = item.Value;
					markerSpansProvider.Clear(markerKind);
				}
			}
			catch (Exception exc) { Xout.LogExc(exc); }
		}
		/// <summary>
		/// Only the ExtFind1, ExtFind2 and FindRefs kinds are cleared; markers of the other kinds,
		/// such as markerCodeAnalyzer or markerAutoText, stay in place.
		/// </summary>
		public void ClearAllMarkers()
		{
			try
			{
				foreach (var item in _spanListProviders)
				{	
					var markerSpansProvider = item.Value;
					markerSpansProvider.Clear(MarkerKind.markerExtFind1);
					markerSpansProvider.Clear(MarkerKind.markerExtFind2);
					markerSpansProvider.Clear(MarkerKind.markerFindRefs);
				}
			}
			catch (Exception exc) { Xout.LogExc(exc); }
		}
		public void AddMarker(MarkerKind markerKind, IVsTextView vstextView, int iStartLine, int iStartCol, int iEndLine, int iEndCol)
		{
			try
			{
				var textView = Support.GetWpfTextView(vstextView);
				if(textView == null)
				{
					Xout.LogInf("MarkerSpansControllerService.AddMarker - textView is null");
					return;
				}
				MarkerSpansProvider markerSpansProvider = null;
				if(textView != null)
				{
					// This key is the same string MarkerTagger uses with textView.Properties for
					// its per-view provider.
					markerSpansProvider = Support.TryGetObjectFromTextView<MarkerSpansProvider>(vstextView, _spanListProviders, "MarkerSpansProvider92");

				}
				if (markerSpansProvider != null)
				{
					ITextSnapshotLine startTextSnapshotLine = null;
					ITextSnapshotLine endTextSnapshotLine = null;
					var textSnapshot = textView.TextBuffer.CurrentSnapshot;
					// GetLineFromLineNumber throws for a line number outside the snapshot; the
					// exception is swallowed, so the line stays null and the else branch logs
					// instead of adding a span.
					try
					{
						startTextSnapshotLine = textSnapshot.GetLineFromLineNumber(iStartLine);
						endTextSnapshotLine = textSnapshot.GetLineFromLineNumber(iEndLine);
					}
					catch  { }
					if(startTextSnapshotLine != null && endTextSnapshotLine != null)
					{
						var start = startTextSnapshotLine.Start.Position + iStartCol;
						var end = endTextSnapshotLine.Start.Position + iEndCol;
						var sspan = new SnapshotSpan(textSnapshot, start, end - start);
						markerSpansProvider.AddSnapshotSpan(markerKind, sspan);
					}
					else
					{
						Xout.LogInf("MarkerSpansControllerService.AddMarker - textSnapshotLine_Start/End is null");
					}
				}
				else
				{
					Xout.LogInf("MarkerSpansControllerService.AddMarker - spanListProvider is null");
				}
			}
			catch (Exception exc) { Xout.LogExc(exc); }
		}
	}
}
