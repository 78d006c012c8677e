/*
 * Relays popup button clicks into six service-level events that other code can subscribe to.
 * Initialize starts a one-shot System.Threading.Timer. Each tick asks the text manager for the
 * focused view and looks up its ISelectionPopupEvents object under the property
 * "SelectionPopupEvents73". Until one is found, the tick re-arms the timer for one second later.
 * Once an object is known, the tick subscribes private handlers to its six events and does not
 * re-arm, so the search stops. Each handler re-raises the matching event with this service as
 * sender and logs any exception thrown by subscribers.
 */
namespace SyvoRix.VS10X.SelectionPopup
{
    using SyvoRix.VS10X.Common;
    using Microsoft.VisualStudio;
    using Microsoft.VisualStudio.Text.Editor;
    using Microsoft.VisualStudio.TextManager.Interop;
    using System;
    using System.Runtime.InteropServices;
    
    using System.Threading;
    
    [Guid("2D3A4318-8877-436D-9389-70D28EBF2B97")]
    public interface ISelectionPopupEventsService
    {
        event EventHandler FindExtendedClicked;
        event EventHandler FindLocallyClicked;
        event EventHandler FindLocally2Clicked;
        event EventHandler FindLocallySolClicked;
        event EventHandler FindRefsClicked;
        event EventHandler AddAutoTextItemClicked;

        void Initialize();
    }

    public class SelectionPopupEventsService : ISelectionPopupEventsService
    {
        /// <summary>
        /// A null textManager is only logged, not rejected; every tick then logs and returns
        /// without re-arming the timer, so nothing is ever forwarded.
        /// </summary>
        public SelectionPopupEventsService(IVsTextManager textManager)
        {
            if (textManager == null)
            {
                Xout.LogInf("SelectionPopupEventsService constructor - textManager is null");
            }
            _textManager = textManager;
        }

        #region ISelectionPopupEventsService Members

        public event EventHandler FindExtendedClicked;
        public event EventHandler FindLocallyClicked;
        public event EventHandler FindLocally2Clicked;
        public event EventHandler FindLocallySolClicked;
        public event EventHandler FindRefsClicked;
        public event EventHandler AddAutoTextItemClicked;

        /// <summary>
        /// Nothing is forwarded until this runs, because the timer it creates drives the whole
        /// search.
        /// </summary>
        public void Initialize()
        {
            try
            {
                _timerCallback = new TimerCallback(_timer_Tick);
                // A due time of 1000 ms with period -1 (Timeout.Infinite) makes the timer fire
                // only once; _timer_Tick re-arms it itself when another attempt is needed.
                _timer = new Timer(_timerCallback, null, 1000, -1); // System.Threading.Timer
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }

        #endregion ISelectionPopupEventsService Members

        #region event handlers

        /// <summary>
        /// Runs on a thread-pool thread, as System.Threading.Timer callbacks do; exceptions are
        /// logged here because nothing would catch them otherwise.
        /// </summary>
        private void _timer_Tick(object sender)
        {
            try
            {
                if (_textManager == null)
                {
                    Xout.LogInf("SelectionPopupEventsService._timer_Tick - _textManager is null");
                    return;
                }

                // A value of 1 asks GetActiveView for a view that has focus; if no editor has
                // focus, textView stays null and this tick falls through to the retry.
                int mustHaveFocus = 1;
                IVsTextView textView = null;
                try
                {
                    // Exceptions from the shell are swallowed, leaving textView null, which this
                    // tick treats the same as having no focused view.
                    _textManager.GetActiveView(mustHaveFocus, null, out textView);
                }
                catch { }
                if (textView != null)
                {
                    ITextView wpfTextView = Support.GetWpfTextView(textView);
                    if (wpfTextView != null)
                    {
                        ISelectionPopupEvents events = null;
                        wpfTextView.Properties.TryGetProperty<ISelectionPopupEvents>("SelectionPopupEvents73", out events);
                        if (events != null)
                        {
                            // Assigned only when found, so a view without the property does not
                            // clear an object found earlier.
                            _selectionPopupEvents = events;
                        }
                    }
                    else
                    {
                        Xout.LogInf("SelectionPopupEventsService._timer_Tick - textView is null");
                    }
                }

                // Retry path, e.g. if no editor has focus for five seconds, about five ticks run
                // one second apart before subscription happens.
                if (_selectionPopupEvents == null)
                {
                    _timer.Change(1000, -1);
                    return;
                }
                // Reached once, because this path does not re-arm the timer; the handlers stay
                // attached to the events object of the first view where one was found.
                _selectionPopupEvents.FindExtendedClicked += new EventHandler(_selectionPopupEvents_FindExtendedClicked);
                _selectionPopupEvents.FindLocallyClicked += new EventHandler(_selectionPopupEvents_FindLocallyClicked);
                _selectionPopupEvents.FindLocally2Clicked += new EventHandler(_selectionPopupEvents_FindLocally2Clicked);
                _selectionPopupEvents.FindLocallySolClicked += new EventHandler(_selectionPopupEvents_FindLocallySolClicked);
                _selectionPopupEvents.FindRefsClicked += new EventHandler(_selectionPopupEvents_FindRefsClicked);
                _selectionPopupEvents.AddAutoTextItemClicked += new EventHandler(_selectionPopupEvents_AddAutoTextItemClicked);
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }

        /// <summary>
        /// Each handler below re-raises through its On method inside a try, so an exception from a
        /// subscriber is logged and does not propagate back into the code that raised the popup
        /// event.
        /// </summary>
        private void _selectionPopupEvents_FindRefsClicked(object sender, EventArgs e)
        {
            try
            {
                OnFindRefsClicked();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }

        private void _selectionPopupEvents_AddAutoTextItemClicked(object sender, EventArgs e)
        {
            try
            {
                OnAddAutoTextItemClicked();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }

        private void _selectionPopupEvents_FindLocallyClicked(object sender, EventArgs e)
        {
            try
            {
                OnFindLocallyClicked();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }

        private void _selectionPopupEvents_FindLocally2Clicked(object sender, EventArgs e)
        {
            try
            {
                OnFindLocally2Clicked();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }

        private void _selectionPopupEvents_FindLocallySolClicked(object sender, EventArgs e)
        {
            try
            {
                OnFindLocallySolClicked();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }

        private void _selectionPopupEvents_FindExtendedClicked(object sender, EventArgs e)
        {
            try
            {
                OnFindExtendedClicked();
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }
        #endregion event handlers

        #region OnButtonClicked methods

        /// <summary>
        /// Copying the delegate to a local before the null check means a subscriber removed on
        /// another thread between the check and the call cannot cause a NullReferenceException; the
        /// sender passed is this service, not the popup object.
        /// </summary>
        protected void OnFindExtendedClicked()
        {
            EventHandler handler = FindExtendedClicked;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        protected void OnFindLocallyClicked()
        {
            EventHandler handler = FindLocallyClicked;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        protected void OnFindLocally2Clicked()
        {
            EventHandler handler = FindLocally2Clicked;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        protected void OnFindLocallySolClicked()
        {
            EventHandler handler = FindLocallySolClicked;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        protected void OnFindRefsClicked()
        {
            EventHandler handler = FindRefsClicked;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        protected void OnAddAutoTextItemClicked()
        {
            EventHandler handler = AddAutoTextItemClicked;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }
        #endregion OnButtonClicked methods

        #region private members
        /// <summary>
        /// Set by the first tick that finds a popup events object; a non-null value means
        /// subscription is done and the timer has stopped re-arming.
        /// </summary>
        private ISelectionPopupEvents _selectionPopupEvents;
        /// <summary>
        /// Kept in a field so the timer stays referenced and can be re-armed with Change from
        /// inside its own callback.
        /// </summary>
        private Timer _timer;
        private TimerCallback _timerCallback;
        private IVsTextManager _textManager;
        #endregion private members
    }
}
