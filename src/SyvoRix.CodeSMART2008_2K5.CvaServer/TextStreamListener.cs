using System;
using Microsoft.VisualStudio;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.TextManager.Interop;
using Microsoft.VisualStudio.OLE.Interop;

namespace SyvoRix.CodeSMART2008_2K5.CvaServer
{
/// <summary>
/// Text Stream Listener
/// </summary>
    public class TextStreamListener : IVsTextStreamEvents, IDisposable
    {
        private bool isDisposed;
        private uint cookieTextStreamEvents;
        private IConnectionPoint connectionPointTextStream;
        private IVsTextView vsTextView = null;
        /// <summary>
        /// Static, so disposal of every listener instance serializes on this one lock.
        /// </summary>
        private static volatile object Mutex = new object();
        public event System.EventHandler<System.EventArgs> TextStreamChanged;
        public virtual void OnTextStreamChanged()
        {
            // Copying to a local keeps a handler removed on another thread from nulling the
            // delegate between the check and the call.
            var eh = TextStreamChanged;
            if (null != eh)
            {
                // Handlers receive null instead of EventArgs, so they must not read e.
                eh(this, null);
            }
        }

        #region Constructors
        /// <summary>
        /// Leaves the view null, so the first start must use the overload that takes a view.
        /// </summary>
        public TextStreamListener()
        {
        }

        public TextStreamListener(IVsTextView textView)
        {
            vsTextView = textView;
        }
        #endregion

        /// <summary>
        /// Starts the engine.
        /// </summary>
        public void StartEngine()
        {
            StartEngine(vsTextView);
        }

        /// <summary>
        /// Starts the engine.
        /// </summary>
        /// <param name="aVsTextView">A vs text view.</param>
        public void StartEngine(IVsTextView aVsTextView)
        {
            // Only the latest subscription is kept, so stop before starting again on another view.
            if (aVsTextView != vsTextView)
            {
                vsTextView = aVsTextView;
            }

            IVsTextLines buff;
            // If the buffer lookup fails nothing is advised and no error surfaces; exceptions from
            // Advise do propagate.
            int hr = vsTextView.GetBuffer(out buff);
            if (hr == VSConstants.S_OK)
            {
                IConnectionPointContainer container = buff as IConnectionPointContainer;
                if (container != null)
                {
                    Guid sinkGuid = typeof(IVsTextStreamEvents).GUID;
                    container.FindConnectionPoint(ref sinkGuid, out connectionPointTextStream);
                    if (connectionPointTextStream != null)
                    {
                        // The buffer holds this sink until Unadvise is called with the returned
                        // cookie.
                        connectionPointTextStream.Advise(this, out cookieTextStreamEvents);
                    }
                }
            }
        }

        void IDisposable.Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Stops the engine.
        /// </summary>
        public void StopEngine()
        {
            // A zero cookie means not subscribed, so repeated calls do nothing.
            if (cookieTextStreamEvents != 0 && connectionPointTextStream != null)
            {
                connectionPointTextStream.Unadvise(cookieTextStreamEvents);
                cookieTextStreamEvents = 0;
            }
        }

        protected virtual void Dispose(bool disposing)
        {
            if (!this.isDisposed)
            {
                // use mutex to make threadsafe against concurrent access for thread safe cleanup code
                // (although double disposing is no problem)
                lock (Mutex)
                {
                    if (disposing)
                    {
                        // This object will be cleaned up by the Dispose method.
                        // Therefore, you should call GC.SupressFinalize to
                        // take this object off the finalization queue 
                        // and prevent finalization code for this object
                        // from executing a second time.
                        StopEngine();
                    }

                    this.isDisposed = true;
                }
            }
        }

        #region IVsTextStreamEvents Members

        void IVsTextStreamEvents.OnChangeStreamAttributes(int iPos, int iLength)
        {
        }

        /// <summary>
        /// Position, lengths and fLast are dropped, so listeners learn only that the text changed.
        /// </summary>
        void IVsTextStreamEvents.OnChangeStreamText(int iPos, int iOldLen, int iNewLen, int fLast)
        {
            OnTextStreamChanged();
        }

        #endregion
    }
}
