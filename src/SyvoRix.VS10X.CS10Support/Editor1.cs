/*
 * Shows a tooltip adornment in code editor views that tells the user how to complete a piece of
 * AutoText. TextViewCreationListener runs once for each document view of code. It gets an
 * OptionsService from a DteAdapter the first time and reuses it for every later view, then
 * attaches one AutoTextTTPresenter to the view's property bag under the key "AutoTextTTPresenter".
 * AutoTextTTControllerService finds that presenter from an IVsTextView under the same key, builds
 * the message and the cleaned replacement code, and asks the presenter to show or hide it. The
 * presenter places an AutoTextTTUI on the named adornment layer at the selection, positions it
 * near the caret once it has loaded, and removes it on selection change or timer expiry. It
 * rebuilds the tooltip when a layout pass drops it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Composition;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using SyvoRix.VS10X.Common;
using Microsoft.VisualStudio.Text;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Text.Formatting;
using Microsoft.VisualStudio.Utilities;

namespace SyvoRix.VS10X.CS10Support
{
    /// <summary>
    /// Establishes an <see cref="IAdornmentLayer"/> to place the adornment on and exports the <see cref="IWpfTextViewCreationListener"/>
    /// that instantiates the adornment on the event of a <see cref="IWpfTextView"/>'s creation
    /// </summary>
    [Export(typeof(IWpfTextViewCreationListener))]
    [ContentType("code")]
    [TextViewRole(PredefinedTextViewRoles.Document)]
    internal sealed class TextViewCreationListener : IWpfTextViewCreationListener
    {
        /// <summary>
        /// The manager is created once per listener instance and is shared by every view this
        /// listener sees. A failure here is only logged.
        /// </summary>
        public TextViewCreationListener()
        {
            try
            {
                _presentersManager = new PresentersManager();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }

        /// <summary>
        /// Defines the adornment layer for the AutoText tooltip. This layer is ordered
        /// after the caret layer in the Z-order
        /// </summary>
        [Export(typeof(AdornmentLayerDefinition))]
        [Name("CS10AutoTextTTAdornmentLayer")]
        [Order(After = PredefinedAdornmentLayers.Caret)]
        public AdornmentLayerDefinition AutoTextTTLayerDefinition;

        /// <summary>
        /// Filled from the first created view and then handed unchanged to the presenter of every
        /// later view.
        /// </summary>
        OptionsService _optionsService;

        /// <summary>
        /// Instantiates an AutoTextTTPresenter manager when a textView is created.
        /// </summary>
        /// <param name="textView">The <see cref="IWpfTextView"/> upon which the adornment will be placed</param>
        void IWpfTextViewCreationListener.TextViewCreated(IWpfTextView textView)
        {
            try
            {
                // Only the buffer of the first view that reaches this point is used to build the
                // DteAdapter.
                if (_optionsService == null)
                {
                    var dte = new DteAdapter(textView.TextBuffer);
                    _optionsService = dte.OptionsService;
                }
                _presentersManager.Add(textView, _optionsService);
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }

        PresentersManager _presentersManager;

        /// <summary>
        /// Keeps a reference to each presenter until its view closes, then drops it through the
        /// presenter's Closed event.
        /// </summary>
        class PresentersManager
        {
            List<AutoTextTTPresenter> _presenters = new List<AutoTextTTPresenter>();

            public void Add(IWpfTextView textView, OptionsService optionsService)
            {
                try
                {
                    // GetOrCreateSingletonProperty returns the presenter already stored under this
                    // key on the view, or runs the factory once to create one. The key must match
                    // the one GetPresenter reads back.
                    var presenter = textView.Properties.GetOrCreateSingletonProperty(
                        "AutoTextTTPresenter",
                        () => new AutoTextTTPresenter(textView, optionsService));
                    presenter.Closed += _presenter_Closed;
                    _presenters.Add(presenter);
                }
                catch (Exception ex)
                {
                    Xout.LogExc(ex);
                }
            }

            /// <summary>
            /// Senders that are not an AutoTextTTPresenter are ignored. List.Remove deletes only
            /// the first matching entry.
            /// </summary>
            void _presenter_Closed(object sender, EventArgs e)
            {
                try
                {
                    var p = sender as AutoTextTTPresenter;
                    if (p != null)
                    {
                        _presenters.Remove(p);
                    }
                }
                catch (Exception ex)
                {
                    Xout.LogExc(ex);
                }
            }
        }

    }//TextViewCreationListener

    /// <summary>
    /// Owns the tooltip for one text view. _adornmentVisible records that the tooltip should be
    /// shown, separately from the control's IsVisible. The editor can remove the adornment during a
    /// layout pass while the flag stays true, and LayoutChanged uses that mismatch to rebuild it.
    /// </summary>
    internal class AutoTextTTPresenter
    {
        IWpfTextView _textView;
        AutoTextTTUI _adornment;
        bool _adornmentVisible;
        IAdornmentLayer _layer;
        OptionsService _optionsService;
        DispatcherTimer _timerHidePopup;

        /// <summary>
        /// Raised from the view's Closed handler before this presenter unhooks its view events.
        /// </summary>
        public event EventHandler Closed; //When textView is closed
        protected void OnClosed()
        {
            EventHandler handler = Closed;
            if (handler != null)
                handler(this, new EventArgs());
        }

        public event EventHandler MoreClicked;
        protected void OnMoreClicked()
        {
            EventHandler handler = MoreClicked;
            if (handler != null)
                handler(this, new EventArgs());
        }

        /// <summary>
        /// Lets the controller service subscribe to MoreClicked only when there is no handler yet,
        /// so repeated ShowTT calls do not stack duplicate subscriptions.
        /// </summary>
        public bool MoreClickedHasHandler
        {
            get
            {
                return this.MoreClicked != null;
            }
        }

        const string AdornmentTag = "CS10AutoTextTT";
        string _adornmentTag = AdornmentTag;

        /// <summary>
        /// Cached by ShowAdornment so _ShowAdornment can rebuild the same tooltip after a layout
        /// change discards it.
        /// </summary>
        string _lastText = string.Empty;
        string _lastReplacementCode = string.Empty;

        public AutoTextTTPresenter(IWpfTextView textView, OptionsService optionsService)
        {
            this._textView = textView;
            this._optionsService = optionsService;
            // This name must match the AdornmentLayerDefinition exported by the listener, or the
            // editor cannot resolve the layer.
            this._layer = _textView.GetAdornmentLayer("CS10AutoTextTTAdornmentLayer");

            _ConnectAllEvents();

            // This DispatcherTimer constructor starts the timer at once, so it is stopped right
            // away and only runs after a show restarts it. It ticks on the dispatcher of the
            // thread that creates the presenter.
            _timerHidePopup = new DispatcherTimer(
                 new TimeSpan(0, 0, 0, 10), //10sec
                 DispatcherPriority.ApplicationIdle,
                  _timerHidePopup_Tick,
                 Dispatcher.CurrentDispatcher);
            _timerHidePopup.Stop();
        }//ctor

        /// <summary>
        /// Unhooks the old control's Loaded and MoreClicked handlers before replacing it, so a
        /// discarded control can no longer position itself or raise MoreClicked through this
        /// presenter.
        /// </summary>
        void _CreateNewAdornment()
        {
            if (_adornment != null)
            {
                try
                {
                    _adornment.Loaded -= _adornment_Loaded;
                    _adornment.MoreClicked -= _adornment_MoreClicked;
                    _adornment = null;
                }
                catch
                {
                }
            }

            _adornment = new AutoTextTTUI();
            _adornment.Loaded += _adornment_Loaded;
            _adornment.MoreClicked += _adornment_MoreClicked;
        }

        void _adornment_MoreClicked(object sender, EventArgs e)
        {
            OnMoreClicked();
        }

        /// <summary>
        /// Runs after the control has been measured, so ActualHeight is known. The tooltip goes 7
        /// pixels above the caret character, but if that would start above the viewport it goes at
        /// the character's top plus 7 instead. Example: with a character top of 100 and a height of
        /// 40, y is 53. If ViewportTop is 80, then 53 &lt; 80 and y becomes 107.
        /// </summary>
        private void _adornment_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // A Successor-affinity mapping of the caret into the current snapshot can fail and
                // return null, and then the control keeps its default position.
                SnapshotPoint? spStart = _textView.Caret.Position.Point.GetPoint(_textView.TextBuffer.CurrentSnapshot, PositionAffinity.Successor);
                if (!spStart.HasValue)
                {
                    Xout.LogInf("AutoTextTTPresenter.TextViewSink._adornment_Loaded, spStart is null");
                    return;
                }

                IWpfTextViewLine line = _textView.GetTextViewLineContainingBufferPosition(spStart.Value);
                // The line is null when the caret position is not currently formatted in the view.
                if (line == null)
                    return;

                TextBounds tb = line.GetCharacterBounds(spStart.Value);

                double y = tb.Top - _adornment.ActualHeight - 7;
                if (y < _textView.ViewportTop)
                    y = tb.Top + 7;

                double x = tb.Left;

                Canvas.SetTop(_adornment, y);
                Canvas.SetLeft(_adornment, x);
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }

        void _ConnectAllEvents()
        {
            _textView.Closed += _textView_Closed;
            _textView.LayoutChanged += _textView_LayoutChanged;
            _textView.Selection.SelectionChanged += _textView_Selection_SelectionChanged;
        }

        /// <summary>
        /// The flag is set only after _CreateNewAdornment, so _adornment is not null whenever this
        /// check reaches IsVisible.
        /// </summary>
        void _textView_LayoutChanged(object sender, TextViewLayoutChangedEventArgs e)
        {
            if (_adornmentVisible && !_adornment.IsVisible)
                _ShowAdornment();
        }

        void _DisconnectAllEvents()
        {
            _textView.LayoutChanged -= _textView_LayoutChanged;
            _textView.Closed -= _textView_Closed;
            _textView.Selection.SelectionChanged -= _textView_Selection_SelectionChanged;
        }

        /// <summary>
        /// Subscribers to Closed are notified first, and then every view handler is removed so the
        /// closed view no longer calls into this presenter.
        /// </summary>
        void _textView_Closed(object sender, EventArgs e)
        {
            try
            {
                OnClosed();
                _DisconnectAllEvents();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }

        void _textView_Selection_SelectionChanged(object sender, EventArgs e)
        {
            try
            {
                // Any selection change hides a showing tooltip and clears the flag, so later
                // layout passes do not bring it back.
                if (_adornmentVisible)
                    this.HideAdornment();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }

        /// <summary>
        /// Creates the TT and shows it at the current selection
        /// </summary>
        public void ShowAdornment(string text, string replacementCode)
        {
            // The new text is stored first because _ShowAdornment reads these fields. That call
            // and the steps after it each remove any existing tooltip and add a fresh control, so
            // one tooltip is left on the layer.
            _lastText = text;
            _lastReplacementCode = replacementCode;

            _ShowAdornment();

            HideAdornment();
            _CreateNewAdornment();

            _adornment.label.Text = text;
            _adornment.txt.Text = replacementCode;
            _adornmentVisible = true;

            // The adornment is anchored to the first selected span. Its on-screen position is then
            // set by the Loaded handler.
            _layer.AddAdornment(_textView.Selection.SelectedSpans[0], _adornmentTag, _adornment);
            Support.RestartTimer(_timerHidePopup);
        }

        void _ShowAdornment()
        {
            HideAdornment();
            _CreateNewAdornment();

            _adornment.label.Text = _lastText;
            _adornment.txt.Text = _lastReplacementCode;
            _adornmentVisible = true;

            _layer.AddAdornment(_textView.Selection.SelectedSpans[0], _adornmentTag, _adornment);
            Support.RestartTimer(_timerHidePopup);
        }

        public void HideAdornment()
        {
            if (_adornment == null)
                return;

            _adornmentVisible = false;
            _layer.RemoveAdornmentsByTag(_adornmentTag);
        }

        /// <summary>
        /// The tooltip is removed only after its Opacity has dropped below 0.55. While Opacity
        /// stays at or above that value, the timer keeps firing every 10 seconds and checks again.
        /// </summary>
        void _timerHidePopup_Tick(object sender, EventArgs e)
        {
            if (_adornment == null)
                return;
            try
            {
                if (_adornment.Opacity < 0.55)
                {
                    _timerHidePopup.Stop();
                    this.HideAdornment();
                }
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }
    }//AutoTextTTPresenter

    /// <summary>
    /// Finds the presenter attached to a view and passes show and hide requests to it. A click on
    /// the tooltip's More link surfaces here as OpenManagerAsked.
    /// </summary>
    public class AutoTextTTControllerService : IAutoTextTTControllerService
    {
        public void ShowTT(Microsoft.VisualStudio.TextManager.Interop.IVsTextView vstextView, string text, bool useShiftTab)
        {
            var presenter = GetPresenter(vstextView);
            if (presenter == null)
                return;

            var code = text;
            // The {C}, {SB} and {SE} markers are stripped from the AutoText before it is
            // displayed. For example, "if ({C})" is shown as "if ()".
            code = code.Replace("{C}", "");
            code = code.Replace("{SB}", "");
            code = code.Replace("{SE}", "");

            // The hint text depends on useShiftTab: true gives the Shift+Tab message, and false
            // gives the two-periods message.
            var msg = useShiftTab ? "Press <Shift>+<Tab> to complete to:" : "Press '..' (two periods) to complete to:";

            // A presenter can carry only one handler set up this way. If any other handler is
            // already attached, this service does not subscribe and will not raise
            // OpenManagerAsked for that presenter.
            if (!presenter.MoreClickedHasHandler)
            {
                presenter.MoreClicked += presenter_MoreClicked;
            }

            presenter.ShowAdornment(msg, code);
        }//ShowTT

        void presenter_MoreClicked(object sender, EventArgs e)
        {
            try
            {
                OnOpenManagerAsked();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }

        /// <summary>
        /// Always reports false, whatever the presenters are showing.
        /// </summary>
        public bool IsVisible
        {
            get { return false; }
        }

        public void HideTT(Microsoft.VisualStudio.TextManager.Interop.IVsTextView vstextView)
        {
            var presenter = GetPresenter(vstextView);
            if (presenter == null)
                return;

            presenter.HideAdornment();
        }

        public event EventHandler OpenManagerAsked;
        protected void OnOpenManagerAsked()
        {
            EventHandler handler = OpenManagerAsked;
            if (handler != null)
                handler(this, new EventArgs());
        }

        /// <summary>
        /// Returns null when the IVsTextView has no WPF view, or when its view never got a
        /// presenter, because the listener only handles document views of code. ShowTT and HideTT
        /// then do nothing.
        /// </summary>
        AutoTextTTPresenter GetPresenter(Microsoft.VisualStudio.TextManager.Interop.IVsTextView vstextView)
        {
            IWpfTextView textView = Support.GetWpfTextView(vstextView);
            if (textView == null)
            {
                Xout.LogInf("AutoTextTTControllerService.ShowTT - textView is null");
                return null;
            }

            AutoTextTTPresenter presenter = null;
            textView.Properties.TryGetProperty("AutoTextTTPresenter", out presenter);
            if (presenter == null)
            {
                Xout.LogInf("AutoTextTTControllerService.ShowTT - presenter is null");
                return null;
            }

            return presenter;
        }

    }//class
}
