/*
 * Shows a small toolbar of find and AutoText buttons just below the end of a text selection and
 * turns button clicks into events that other code subscribes to. The listener creates one popup
 * per code view and stores that same object under its own type and under two string keys. The
 * popup rebuilds the toolbar from scratch on every selection change and every layout change, so
 * the toolbar follows scrolling and editing. A click first removes the toolbar and then raises the
 * matching event through the public On… method, which other code can also call directly.
 */
namespace SyvoRix.VS10X.SelectionPopup
{
    using System;
    using System.ComponentModel.Composition;
    using System.Windows;
    using System.Windows.Controls;
    using Microsoft.VisualStudio.Text;
    using Microsoft.VisualStudio.Text.Editor;
    using Microsoft.VisualStudio.Text.Formatting;
    using Microsoft.VisualStudio.Utilities;
    using SyvoRix.VS10X.Common;

    /// <summary>
    /// Gives each code view its popup and publishes it under the two properties that
    /// SelectionPopupEventsService and SelectionPopupControllerService read.
    /// </summary>
    [Export(typeof(IWpfTextViewCreationListener))]
    [ContentType("code")]
    [TextViewRole(PredefinedTextViewRoles.Document)]
    internal sealed class SelectionPopupViewListener : IWpfTextViewCreationListener
    {
        /// <summary>
        /// The toolbar lies over the text and the caret.
        /// </summary>
        [Export(typeof(AdornmentLayerDefinition))]
        [Name(SelectionPopup.LayerName)]
        [Order(After = PredefinedAdornmentLayers.Caret)]
        public AdornmentLayerDefinition SelectionPopupLayerDefinition;

        public void TextViewCreated(IWpfTextView textView)
        {
            try
            {
                // With no key given, the popup's type is the key, so a repeated call for the same
                // view returns the existing popup.
                var popup = textView.Properties.GetOrCreateSingletonProperty(() => new SelectionPopup(textView));
                // Both string keys point at the same instance, so events and menu actions share
                // one object.
                textView.Properties["SelectionPopupEvents73"] = popup;
                textView.Properties["SelectionPopupMenuActions487"] = popup;
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }
    }

    /// <summary>
    /// A semi-transparent toolbar shown under a non-empty selection; each button raises its
    /// event and closes the toolbar.
    /// </summary>
    internal sealed class SelectionPopup : ISelectionPopupEvents, ISelectionPopupMenuActions
    {
        public const string LayerName = "VS10xSelectionPopup";
        /// <summary>
        /// Resting opacity; hovering over the toolbar raises it to full.
        /// </summary>
        private const double DimOpacity = 0.5;

        private readonly IWpfTextView _textView;
        private readonly IAdornmentLayer _layer;
        /// <summary>
        /// Null means no options are available, and the popup is then treated as switched on.
        /// </summary>
        private readonly OptionsService _optionsService;

        public SelectionPopup(IWpfTextView textView)
        {
            _textView = textView;
            _layer = textView.GetAdornmentLayer(LayerName);
            _optionsService = new DteAdapter(textView.TextBuffer).OptionsService;
            // The selection and the layout both feed _Show, so the toolbar appears, moves and
            // disappears without any other caller.
            _textView.Selection.SelectionChanged += (s, e) => _Show();
            _textView.LayoutChanged += (s, e) => _Show();
        }

        public event EventHandler FindExtendedClicked;
        public event EventHandler FindLocallyClicked;
        public event EventHandler FindLocally2Clicked;
        public event EventHandler FindLocallySolClicked;
        public event EventHandler FindRefsClicked;
        public event EventHandler AddAutoTextItemClicked;

        /// <summary>
        /// Public so other code can raise the same events as the buttons without a click.
        /// </summary>
        public void OnFindExtendedClicked() { _Raise(FindExtendedClicked); }
        public void OnFindLocallyClicked() { _Raise(FindLocallyClicked); }
        public void OnFindLocally2Clicked() { _Raise(FindLocally2Clicked); }
        public void OnFindLocallySolClicked() { _Raise(FindLocallySolClicked); }
        public void OnFindRefsClicked() { _Raise(FindRefsClicked); }
        public void OnAddAutoTextItemClicked() { _Raise(AddAutoTextItemClicked); }

        public void ShowInfo()
        {
            MessageBox.Show(
                "VS10x Selection Popup: select some code to get a semi-transparent toolbar nearby the selection, " +
                "with Extended Find, Find Locally, Find Locally 2, Find in Solution, Find References and Add AutoText Item." +
                (_optionsService != null && !_optionsService.SelectionPopupEnabled ? "\n\nThe popup is currently switched off in the options." : ""),
                "VS10x Selection Popup", MessageBoxButton.OK, MessageBoxImage.Information);
        }

        /// <summary>
        /// An event with no subscribers is null and is skipped.
        /// </summary>
        private void _Raise(EventHandler handler)
        {
            if (handler != null)
            {
                handler(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Redraws the toolbar under the line where the selection ends, or removes it when the
        /// selection is empty, that line is out of sight or the popup is switched off.
        /// </summary>
        private void _Show()
        {
            try
            {
                // Removing first means every early return below leaves no stale toolbar.
                _layer.RemoveAllAdornments();
                // A selection change that arrives during layout is skipped; the LayoutChanged that
                // follows the layout calls _Show again and draws the toolbar.
                if (_textView.IsClosed || _textView.InLayout || _textView.Selection.IsEmpty ||
                    (_optionsService != null && !_optionsService.SelectionPopupEnabled))
                {
                    return;
                }

                // The end is the later position, so for a selection over several lines the toolbar
                // goes under its last line.
                SnapshotPoint end = _textView.Selection.End.Position;
                ITextViewLine line = _textView.TextViewLines.GetTextViewLineContainingBufferPosition(end);
                // Partly visible lines are skipped, so the toolbar is never placed under a clipped
                // line.
                if (line == null || line.VisibilityState != VisibilityState.FullyVisible)
                {
                    return;
                }

                var toolbar = new StackPanel { Orientation = Orientation.Horizontal, Opacity = DimOpacity };
                toolbar.MouseEnter += (s, e) => toolbar.Opacity = 1.0;
                toolbar.MouseLeave += (s, e) => toolbar.Opacity = DimOpacity;
                _AddButton(toolbar, "Find", "Extended Find", OnFindExtendedClicked);
                _AddButton(toolbar, "Local", "Find Locally", OnFindLocallyClicked);
                _AddButton(toolbar, "Local 2", "Find Locally 2", OnFindLocally2Clicked);
                _AddButton(toolbar, "Solution", "Find in Solution", OnFindLocallySolClicked);
                _AddButton(toolbar, "Refs", "Find References", OnFindRefsClicked);
                _AddButton(toolbar, "AutoText", "Add AutoText Item", OnAddAutoTextItemClicked);

                // Clamped to the viewport: a selection end at x = 20 with the viewport's left edge
                // at 100 puts the toolbar at 100.
                Canvas.SetLeft(toolbar, Math.Max(_textView.ViewportLeft, line.GetCharacterBounds(end).Left));
                Canvas.SetTop(toolbar, line.Bottom);
                // Text-relative and tied to the line's extent, so the editor moves the toolbar
                // with that line.
                _layer.AddAdornment(AdornmentPositioningBehavior.TextRelative, line.Extent, null, toolbar, null);
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }

        private void _AddButton(Panel toolbar, string text, string toolTip, Action onClick)
        {
            var button = new Button { Content = text, ToolTip = toolTip, Padding = new Thickness(4, 0, 4, 0) };
            button.Click += (s, e) =>
            {
                // The toolbar is removed before the handler runs, so it closes even when the
                // handler throws; a selection change made by the handler shows it again through
                // _Show.
                _layer.RemoveAllAdornments();
                onClick();
            };
            toolbar.Children.Add(button);
        }
    }
}
