/*
 * Lets the user mark selected text in one of four colours and draws those marks as editor text
 * markers. A provider keeps a single CodeMarker per view in the view's property bag, and that
 * object holds each mark as a tracking span with its colour, so marks move with edits. Selection
 * commands add or remove marks and raise TagsChanged; the editor then calls GetTags, which maps
 * the marks onto the current snapshot and names each tag after its colour. The format definitions
 * supply the fill and border drawn for each such tag name.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Composition;
using System.Linq;
using System.Windows;
using System.Windows.Media;
using Microsoft.VisualStudio.Text;
using Microsoft.VisualStudio.Text.Classification;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Text.Tagging;
using Microsoft.VisualStudio.Utilities;
using SyvoRix.VS10X.Common;

namespace SyvoRix.VS10X.CodeMarker
{
  /// <summary>
  /// Creates the per-view marker and keeps it in the view's properties under "YellowMarker82",
  /// where YellowMarkerService finds it.
  /// </summary>
  [Export(typeof(IViewTaggerProvider))]
  [ContentType("code")]
  [TextViewRole(PredefinedTextViewRoles.Document)]
  [TagType(typeof(TextMarkerTag))]
  internal sealed class CodeMarkerTaggerProvider : IViewTaggerProvider
  {
    public ITagger<T> CreateTagger<T>(ITextView textView, ITextBuffer buffer) where T : ITag
    {
      // Only the view's own top buffer gets a tagger, so any other buffer under the view gets
      // none.
      if (textView == null || textView.TextBuffer != buffer)
        return null;
      // One CodeMarker per view: later requests for the same view return the same object, so they
      // all share its marks. The as-cast yields null when T is a tag type the marker does not
      // serve.
      return textView.Properties.GetOrCreateSingletonProperty("YellowMarker82", () => new CodeMarker(textView)) as ITagger<T>;
    }
  }

  /// <summary>
  /// The marks of one view: each keeps its colour and follows edits through a tracking span.
  /// </summary>
  internal sealed class CodeMarker : ICodeMarkerAccessor, ITagger<TextMarkerTag>
  {
    private readonly ITextView _textView;
    /// <summary>
    /// Not sorted; marks never overlap, because each new mark first removes every mark touching its
    /// span.
    /// </summary>
    private readonly List<KeyValuePair<ITrackingSpan, HighlightColor>> _marks = new List<KeyValuePair<ITrackingSpan, HighlightColor>>();
    private readonly OptionsService _optionsService;

    public CodeMarker(ITextView textView)
    {
      _textView = textView;
      // May be null; GetTags and ShowInfo then treat markers as switched on.
      _optionsService = new DteAdapter(textView.TextBuffer).OptionsService;
    }

    public event EventHandler<SnapshotSpanEventArgs> TagsChanged;

    /// <summary>
    /// Marks each selected span in the colour, replacing older marks that overlap it.
    /// </summary>
    public void HighlightSelection(HighlightColor color)
    {
      // Empty selections are skipped, so a bare caret adds no mark.
      foreach (SnapshotSpan span in _textView.Selection.SelectedSpans.Where(s => !s.IsEmpty))
      {
        _RemoveOverlapping(span);
        // EdgeExclusive keeps text typed at either edge of the mark outside it.
        _marks.Add(new KeyValuePair<ITrackingSpan, HighlightColor>(span.Snapshot.CreateTrackingSpan(span, SpanTrackingMode.EdgeExclusive), color));
        _OnTagsChanged(span);
      }
    }

    /// <summary>
    /// Removes every mark that overlaps the selection.
    /// </summary>
    public void UnhighlightSelection()
    {
      // Unlike HighlightSelection, empty spans are kept, so a caret inside or at the edge of a
      // mark removes it.
      foreach (SnapshotSpan span in _textView.Selection.SelectedSpans)
      {
        _RemoveOverlapping(span);
        _OnTagsChanged(span);
      }
    }

    public void ShowInfo()
    {
      MessageBox.Show(
        "VS10x Code Marker: " + _marks.Count + " marked piece(s) of code in this document.\n\n" +
        "Select some code and choose a marker colour to mark it; select marked code and choose 'None' to unmark it." +
        (_optionsService != null && !_optionsService.YellowMarkerEnabled ? "\n\nMarkers are currently switched off in the options." : ""),
        "VS10x Code Marker", MessageBoxButton.OK, MessageBoxImage.Information);
    }

    public IEnumerable<ITagSpan<TextMarkerTag>> GetTags(NormalizedSnapshotSpanCollection spans)
    {
      // When markers are switched off in the options no tags are produced, but the marks stay in
      // the list.
      if (spans.Count == 0 || (_optionsService != null && !_optionsService.YellowMarkerEnabled))
        yield break;
      // All spans in a normalized collection share one snapshot, so the first gives the version to
      // map marks into.
      ITextSnapshot snapshot = spans[0].Snapshot;
      foreach (var mark in _marks)
      {
        SnapshotSpan markSpan = mark.Key.GetSpan(snapshot);
        // The tag type is "VS10xCodeMarker" plus the colour's enum name; a Yellow mark gives
        // "VS10xCodeMarkerYellow", the Name of CodeMarkerYellowFormat.
        if (spans.IntersectsWith(new NormalizedSnapshotSpanCollection(markSpan)))
          yield return new TagSpan<TextMarkerTag>(markSpan, new TextMarkerTag("VS10xCodeMarker" + mark.Value));
      }
    }

    private void _RemoveOverlapping(SnapshotSpan span)
    {
      // IntersectsWith counts spans that merely touch, so with a mark at 10–20 a new span at 20–25
      // also removes it.
      _marks.RemoveAll(m => m.Key.GetSpan(span.Snapshot).IntersectsWith(span));
    }

    private void _OnTagsChanged(SnapshotSpan span)
    {
      var handler = TagsChanged;
      if (handler != null)
        handler(this, new SnapshotSpanEventArgs(span));
    }
  }

  /// <summary>
  /// The four marker colours the commands offer; each name is "VS10xCodeMarker" plus the
  /// HighlightColor name that CodeMarker puts on its tags.
  /// </summary>
  internal abstract class CodeMarkerFormat : MarkerFormatDefinition
  {
    protected CodeMarkerFormat(Color color)
    {
      ZOrder = 1;
      // Alpha 0x60 (96 of 255, about 38% opacity) lets the text show through the fill, while the
      // border uses the full colour.
      Fill = new SolidColorBrush(Color.FromArgb(0x60, color.R, color.G, color.B));
      // Freezing makes the brush and pen immutable, so WPF can share them across threads.
      Fill.Freeze();
      Border = new Pen(new SolidColorBrush(color), 0.5);
      Border.Freeze();
    }
  }

  [Export(typeof(EditorFormatDefinition))]
  [Name("VS10xCodeMarkerYellow")]
  [UserVisible(true)]
  internal sealed class CodeMarkerYellowFormat : CodeMarkerFormat
  {
    public CodeMarkerYellowFormat() : base(Colors.Yellow) { DisplayName = "VS10x Code Marker Yellow"; }
  }

  [Export(typeof(EditorFormatDefinition))]
  [Name("VS10xCodeMarkerGreen")]
  [UserVisible(true)]
  internal sealed class CodeMarkerGreenFormat : CodeMarkerFormat
  {
    public CodeMarkerGreenFormat() : base(Colors.LimeGreen) { DisplayName = "VS10x Code Marker Green"; }
  }

  [Export(typeof(EditorFormatDefinition))]
  [Name("VS10xCodeMarkerCyan")]
  [UserVisible(true)]
  internal sealed class CodeMarkerCyanFormat : CodeMarkerFormat
  {
    public CodeMarkerCyanFormat() : base(Colors.Cyan) { DisplayName = "VS10x Code Marker Cyan"; }
  }

  [Export(typeof(EditorFormatDefinition))]
  [Name("VS10xCodeMarkerMagenta")]
  [UserVisible(true)]
  internal sealed class CodeMarkerMagentaFormat : CodeMarkerFormat
  {
    public CodeMarkerMagentaFormat() : base(Colors.Magenta) { DisplayName = "VS10x Code Marker Magenta"; }
  }
}
