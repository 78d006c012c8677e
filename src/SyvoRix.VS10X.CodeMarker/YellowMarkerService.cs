/*
 * Keeps one highlighter accessor per editor view and forwards highlight, unhighlight and info
 * requests to it. Each call resolves the accessor through Support.TryGetObjectFromTextView,
 * passing the _higlighters dictionary and the key "YellowMarker82", then calls the matching
 * accessor method. A null accessor is reported through Xout.LogInf and the request is dropped. The
 * IVsTextView and IWpfTextView overloads follow the same path through twin _AddOrRemoveHighlight
 * methods. The public highlight and unhighlight methods catch all exceptions and pass them to
 * Xout.LogExc.
 */
using System;
using System.Collections.Generic;
using Microsoft.VisualStudio.TextManager.Interop;
using Microsoft.VisualStudio.Text.Editor;
using SyvoRix.VS10X.Common;

namespace SyvoRix.VS10X.CodeMarker
{
    public class YellowMarkerService : IYellowMarkerService
    {
        /// <summary>
        /// Keyed by WPF view and passed to Support on every lookup, including lookups made with an
        /// IVsTextView; this class never reads or writes it directly.
        /// </summary>
        private Dictionary<IWpfTextView, ICodeMarkerAccessor> _higlighters = new Dictionary<IWpfTextView, ICodeMarkerAccessor>();

        /// <summary>
        /// Apply YellowHighlighter definition TextFormatting.HighlightFormatDefinition(s) attributes to current unmarked selection
        /// </summary>
        public void HighlightSelection(IVsTextView vstextView, HighlightColor color)
        {
            try
            {
                // false selects the highlight branch, and the color is forwarded unchanged.
                _AddOrRemoveHighlight(vstextView, false, color);
            }
            catch (Exception x)
            {
                Xout.LogExc(x);
            }
        }

        /// <summary>
        /// Apply YellowHighlighter definition TextFormatting.HighlightFormatDefinition(s) attributes to current unmarked selection
        /// </summary>
        public void HighlightSelection(IWpfTextView textView, HighlightColor color)
        {
            try
            {
                _AddOrRemoveHighlight(textView, false, color);
            }
            catch (Exception x)
            {
                Xout.LogExc(x);
            }
        }

        /// <summary>
        /// Remove marked selection and clear it's TextFormatting.HighlightFormatDefinition(s) attributes
        /// </summary>
        public void UnhighlightSelection(IVsTextView vstextView)
        {
            try
            {
                // true selects removal, where the color argument is ignored, so None is passed.
                _AddOrRemoveHighlight(vstextView, true, HighlightColor.None);
            }
            catch (Exception x)
            {
                Xout.LogExc(x);
            }
        }

        /// <summary>
        /// Remove marked selection and clear it's TextFormatting.HighlightFormatDefinition(s) attributes
        /// </summary>
        public void UnhighlightSelection(IWpfTextView textView)
        {
            try
            {
                _AddOrRemoveHighlight(textView, true, HighlightColor.None);
            }
            catch (Exception x)
            {
                Xout.LogExc(x);
            }
        }

        /// <summary>
        /// Show info of the highlighter bound to the given view
        /// </summary>       
        public void ShowInfo(IWpfTextView textView)
        {
            // Unlike the other public methods, ShowInfo has no try block, so an exception from the
            // lookup or the accessor reaches the caller.
            ICodeMarkerAccessor higlighter = Support.TryGetObjectFromTextView<ICodeMarkerAccessor>(textView, _higlighters, "YellowMarker82");
            if (higlighter != null)
            {
                higlighter.ShowInfo();
            }
            else
            {
                Xout.LogInf("YellowMarkerService.ShowInfo - highlighter is null");
            }
        }

        /// <summary>
        /// isRemove picks between the accessor's two methods, and color matters only when isRemove
        /// is false. Example: (view, false, Cyan) calls HighlightSelection(Cyan), while (view,
        /// true, None) calls UnhighlightSelection().
        /// </summary>
        private void _AddOrRemoveHighlight(IVsTextView vstextView, bool isRemove, HighlightColor color)
        {
            ICodeMarkerAccessor higlighter = Support.TryGetObjectFromTextView<ICodeMarkerAccessor>(vstextView, _higlighters, "YellowMarker82");
            if (higlighter != null)
            {
                if (!isRemove)
                {
                    higlighter.HighlightSelection(color);
                }
                else
                {
                    higlighter.UnhighlightSelection();
                }
            }
            else
            {
                Xout.LogInf("YellowMarkerService.AddOrRemoveHighlight - highlighter is null");
            }
        }

        /// <summary>
        /// Same branches as the IVsTextView overload, with the same dictionary and key; changing
        /// one without the other makes the two entry points behave differently.
        /// </summary>
        private void _AddOrRemoveHighlight(IWpfTextView textView, bool isRemove, HighlightColor color)
        {
            ICodeMarkerAccessor higlighter = Support.TryGetObjectFromTextView<ICodeMarkerAccessor>(textView, _higlighters, "YellowMarker82");
            if (higlighter != null)
            {
                if (!isRemove)
                {
                    higlighter.HighlightSelection(color);
                }
                else
                {
                    higlighter.UnhighlightSelection();
                }
            }
            else
            {
                Xout.LogInf("YellowMarkerService.AddOrRemoveHighlight - highlighter is null");
            }
        }
    }
}
