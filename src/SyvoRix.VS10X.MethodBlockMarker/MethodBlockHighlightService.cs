/*
 * Routes highlight and unhighlight requests for a text view to the highlighter object attached to
 * that view. Each public method wraps one shared helper in a try/catch that logs and swallows any
 * exception, so menu handlers calling it see no failure. The helper asks
 * Support.TryGetObjectFromTextView for the view's highlighter under a fixed key, passing the
 * dictionary this service owns. If no highlighter is found, the request is only logged. The
 * IVsTextView and IWpfTextView overloads follow the same path.
 */
using System;
using System.Collections.Generic;
using Microsoft.VisualStudio.TextManager.Interop;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.ComponentModelHost;
using Microsoft.VisualStudio;
using SyvoRix.VS10X.Common;
using System.Windows;

namespace SyvoRix.VS10X.MethodBlockMarker
{
  internal class MethodBlockHighlightService : IMethodBlockHighlightService
  {
    // Controls lifetime of highlighters -- but these might not exist unless we're controling VS through automation!
    private Dictionary<IWpfTextView, IMethodBlockMarkerAccessor> _higlighters;

    #region IMethodBlockHighlightService Members

    /// <summary>
    /// If the dictionary cannot be created, the error is logged and the service is still
    /// constructed.
    /// </summary>
    public MethodBlockHighlightService()
    {
      try
      {
        this._higlighters = new Dictionary<IWpfTextView, IMethodBlockMarkerAccessor>();
      }
      catch (Exception exc)
      {
        Xout.LogExc(exc);
      }
    }

    public void HighlightCurrentMethod(IVsTextView vstextView, HighlightColor color)
    {
      try
      {
        this._AddOrRemoveHighlight(vstextView, false, color);
      }
      catch (Exception exc)
      {
        Xout.LogExc(exc);
      }
    }

    public void HighlightCurrentMethod(IWpfTextView textView, HighlightColor color)
    {
      try
      {
        this._AddOrRemoveHighlight(textView, false, color);
      }
      catch (Exception exc)
      {
        Xout.LogExc(exc);
      }
    }

    public void UnhighlightCurrentMethod(IVsTextView vstextView)
    {
      try
      {
        // Removal ignores the color, so the default value only fills the parameter.
        this._AddOrRemoveHighlight(vstextView, true, default(HighlightColor));
      }
      catch (Exception exc)
      {
        Xout.LogExc(exc);
      }
    }

    public void UnhighlightCurrentMethod(IWpfTextView textView)
    {
      try
      {
        this._AddOrRemoveHighlight(textView, true, default(HighlightColor));
      }
      catch (Exception exc)
      {
        Xout.LogExc(exc);
      }
    }

    private void _AddOrRemoveHighlight(IVsTextView vstextView, bool isRemove, HighlightColor color)
    {
      // Both overloads must use the same key string, or a highlighter found through one view type
      // would be missed through the other.
      IMethodBlockMarkerAccessor highlight = Support.TryGetObjectFromTextView(vstextView, this._higlighters, "MethodBlockHighlighter72");
      // Null means no highlighter is attached to this view, so the call has no visible effect
      // beyond the log entry.
      if (highlight != null)
      {
        // isRemove picks the branch: false marks the current method with color, true unmarks it
        // and color is unused.
        if (!isRemove)
        {
          highlight.MarkCurrentMethod(color);
        }
        else
        {
          highlight.UnmarkCurrentMethod();
        }
      }
      else
      {
        Xout.LogInf("MethodBlockMarkerService.AddOrRemoveHighlighting - highlighter is null");
      }
    }

    private void _AddOrRemoveHighlight(IWpfTextView textView, bool isRemove, HighlightColor color)
    {
      // Same lookup and branching as the IVsTextView overload, for callers that already hold the
      // WPF view.
      IMethodBlockMarkerAccessor highlight = Support.TryGetObjectFromTextView(textView, this._higlighters, "MethodBlockHighlighter72");
      if (highlight != null)
      {
        if (!isRemove)
        {
          highlight.MarkCurrentMethod(color);
        }
        else
        {
          highlight.UnmarkCurrentMethod();
        }
      }
      else
      {
        Xout.LogInf("MethodBlockMarkerService.AddOrRemoveHighlighting - highlighter is null");
      }
    }

    #endregion
  }
}
