using System;
using System.Collections.Generic;
using System.ComponentModel.Composition;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;
using System.Windows.Threading;
using EnvDTE;
using EnvDTE80;
using Microsoft.VisualStudio.Text;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Text.Formatting;
using Microsoft.VisualStudio.Utilities;
using SyvoRix.VS10X.Common;

namespace SyvoRix.VS10X.MethodBlockMarker
{
  /// <summary>
  /// Creates the per-view marker and keeps it in the view's properties under
  /// "MethodBlockHighlighter72", where MethodBlockHighlightService finds it.
  /// </summary>
  [Export(typeof(IWpfTextViewCreationListener))]
  [ContentType("code")]
  [TextViewRole(PredefinedTextViewRoles.Document)]
  internal sealed class MethodBlockMarkerViewListener : IWpfTextViewCreationListener
  {
    /// <summary>
    /// The bands lie under the text.
    /// </summary>
    [Export(typeof(AdornmentLayerDefinition))]
    [Name(MethodBlockMarker.LayerName)]
    [Order(Before = PredefinedAdornmentLayers.Text)]
    public AdornmentLayerDefinition MethodBlockLayerDefinition;

    public void TextViewCreated(IWpfTextView textView)
    {
      try
      {
        textView.Properties.GetOrCreateSingletonProperty<IMethodBlockMarkerAccessor>("MethodBlockHighlighter72", () => new MethodBlockMarker(textView));
      }
      catch (Exception exc)
      {
        Xout.LogExc(exc);
      }
    }
  }

  /// <summary>
  /// The marked methods of one view: a method keeps at most one mark per colour, painted as a
  /// full-width band over its lines and following edits through a tracking span.
  /// </summary>
  internal sealed class MethodBlockMarker : IMethodBlockMarkerAccessor
  {
    public const string LayerName = "VS10xMethodBlockMarker";

    private class Mark
    {
      public ITrackingSpan Span;
      public HighlightColor Color;
    }

    private readonly IWpfTextView _textView;
    private readonly IAdornmentLayer _layer;
    private readonly List<Mark> _marks = new List<Mark>();
    private readonly OptionsService _optionsService;
    private readonly DispatcherTimer _timedMarkTimer;

    public MethodBlockMarker(IWpfTextView textView)
    {
      _textView = textView;
      _layer = textView.GetAdornmentLayer(LayerName);
      _optionsService = new DteAdapter(textView.TextBuffer).OptionsService;
      // Timed marks (navigation) fade out together when the last one has shown for this long.
      _timedMarkTimer = new DispatcherTimer { Interval = TimeSpan.FromMilliseconds(1500) };
      _timedMarkTimer.Tick += (s, e) => { _timedMarkTimer.Stop(); UnmarkAllOfAKind(HighlightColor.ForNavigate); };
      _textView.LayoutChanged += (s, e) => _Redraw();
    }

    /// <summary>
    /// The four colours of the commands are exclusive: a method marked yellow and then green is
    /// green.
    /// </summary>
    public void MarkCurrentMethod(HighlightColor color)
    {
      if (_optionsService != null && !_optionsService.MethodBlockHighlightEnabled)
        return;
      CodeElement2 ce = _GetCurrentMethod();
      if (ce == null)
        return;
      _RemoveMarks(ce, c => c >= HighlightColor.Yellow && c <= HighlightColor.Magenta);
      MarkMethod(ce, color);
    }

    public void MarkMethod(CodeElement2 ce, HighlightColor color)
    {
      SnapshotSpan? span = Support.GetCodeElementBodySpan(ce, _textView);
      if (span == null)
        return;
      _marks.RemoveAll(m => m.Color == color && _SameStart(m, span.Value));
      _marks.Add(new Mark { Span = span.Value.Snapshot.CreateTrackingSpan(span.Value, SpanTrackingMode.EdgeInclusive), Color = color });
      _Redraw();
    }

    public void MarkMethodTimed(CodeElement2 ce)
    {
      MarkMethod(ce, HighlightColor.ForNavigate);
      Support.RestartTimer(_timedMarkTimer);
    }

    public void MarkMethodTimedSingleOne(CodeElement2 ce)
    {
      _marks.RemoveAll(m => m.Color == HighlightColor.ForNavigate);
      MarkMethodTimed(ce);
    }

    public void UnmarkCurrentMethod()
    {
      CodeElement2 ce = _GetCurrentMethod();
      if (ce != null)
        _RemoveMarks(ce, c => c >= HighlightColor.Yellow && c <= HighlightColor.Magenta);
    }

    public void UnmarkMethod(CodeElement2 ce)
    {
      _RemoveMarks(ce, c => true);
    }

    public void UnmarkMethod(CodeElement2 ce, HighlightColor color)
    {
      _RemoveMarks(ce, c => c == color);
    }

    public void UnmarkMethodHistory(CodeElement2 ce)
    {
      UnmarkMethod(ce, HighlightColor.CodeMapHistory);
    }

    public void UnmarkAllOfAKind(HighlightColor color)
    {
      _marks.RemoveAll(m => m.Color == color);
      _Redraw();
    }

    private void _RemoveMarks(CodeElement2 ce, Predicate<HighlightColor> colors)
    {
      SnapshotSpan? span = Support.GetCodeElementBodySpan(ce, _textView);
      if (span == null)
        return;
      _marks.RemoveAll(m => colors(m.Color) && _SameStart(m, span.Value));
      _Redraw();
    }

    /// <summary>
    /// A method is known by where its body starts: code model objects of one method need not be
    /// the same object from call to call.
    /// </summary>
    private static bool _SameStart(Mark mark, SnapshotSpan span)
    {
      return mark.Span.GetStartPoint(span.Snapshot).Position == span.Start.Position;
    }

    /// <summary>
    /// The function or property that holds the caret, found through the file's code model;
    /// null outside any method or for a file that no project holds.
    /// </summary>
    private CodeElement2 _GetCurrentMethod()
    {
      try
      {
        FileCodeModel2 fcm = new DteAdapter(_textView.TextBuffer).GetTexBufferFcm(_textView.TextBuffer);
        if (fcm == null)
        {
          Xout.LogInf("MethodBlockMarker._GetCurrentMethod - no code model for this view");
          return null;
        }
        SnapshotPoint caret = _textView.Caret.Position.BufferPosition;
        ITextSnapshotLine line = caret.GetContainingLine();
        var document = (TextDocument)fcm.Parent.Document.Object("TextDocument");
        EditPoint point = document.StartPoint.CreateEditPoint();
        // EnvDTE lines and offsets start at 1.
        point.MoveToLineAndOffset(line.LineNumber + 1, caret.Position - line.Start.Position + 1);
        foreach (vsCMElement kind in new[] { vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementProperty })
        {
          try
          {
            // Throws when no element of that kind holds the point.
            var ce = fcm.CodeElementFromPoint(point, kind) as CodeElement2;
            if (ce != null)
              return ce;
          }
          catch
          {
          }
        }
      }
      catch (Exception exc)
      {
        Xout.LogExc(exc);
      }
      return null;
    }

    private void _Redraw()
    {
      try
      {
        _layer.RemoveAllAdornments();
        if (_marks.Count == 0 || _textView.IsClosed || _textView.InLayout)
          return;
        ITextSnapshot snapshot = _textView.TextSnapshot;
        foreach (ITextViewLine line in _textView.TextViewLines)
        {
          foreach (Mark mark in _marks)
          {
            SnapshotSpan span = mark.Span.GetSpan(snapshot);
            if (line.Start.Position > span.End.Position || line.End.Position < span.Start.Position)
              continue;
            var band = new Rectangle
            {
              Width = _textView.ViewportWidth,
              Height = line.Height,
              Fill = new SolidColorBrush(_ToColor(mark.Color))
            };
            Canvas.SetLeft(band, _textView.ViewportLeft);
            Canvas.SetTop(band, line.Top);
            _layer.AddAdornment(AdornmentPositioningBehavior.TextRelative, line.Extent, mark, band, null);
          }
        }
      }
      catch (Exception exc)
      {
        Xout.LogExc(exc);
      }
    }

    private static Color _ToColor(HighlightColor color)
    {
      Color c;
      switch (color)
      {
        case HighlightColor.Yellow: c = Colors.Yellow; break;
        case HighlightColor.Green: c = Colors.LimeGreen; break;
        case HighlightColor.Cyan: c = Colors.Cyan; break;
        case HighlightColor.Magenta: c = Colors.Magenta; break;
        case HighlightColor.Red: c = Colors.Red; break;
        case HighlightColor.Blue: c = Colors.Blue; break;
        case HighlightColor.Purple: c = Colors.Purple; break;
        case HighlightColor.ForNavigate: c = Colors.Orange; break;
        case HighlightColor.CodeMapFavorite: c = Colors.Gold; break;
        default: c = Colors.Gray; break;
      }
      return Color.FromArgb(0x30, c.R, c.G, c.B);
    }
  }
}
