using System;
using System.Runtime.InteropServices;
using Microsoft.VisualStudio;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.TextManager.Interop;
using Microsoft.VisualStudio.OLE.Interop;

namespace SyvoRix.CodeSMART2008_2K5.CvaServer
{
/// <summary>
/// Undo Engine
/// </summary>
    public class UndoEngine : IVsUndoRedoClusterWithCommitEvents, IDisposable
    {
        private bool isDisposed;

        // Connection point Information
        private uint cookieEvents;
        private IConnectionPoint connectionPoint;
        private IVsTextView vsTextView = null;
        /// <summary>
        /// Separate from the listener's lock; static, so all engines share it.
        /// </summary>
        private static volatile object Mutex = new object();
        public event System.EventHandler<System.EventArgs> UndoRedoFired;
        public virtual void OnUndoRedoFired()
        {
            var eh = UndoRedoFired;
            if (null != eh)
            {
                // Handlers receive null instead of EventArgs.
                eh(this, null);
            }
        }
        /// <summary>
        /// Starts the engine.
        /// </summary>
        /// <param name="aVsTextView">A vs text view.</param>
        public void StartEngine(IVsTextView aVsTextView)
        {
            // The view must be non-null; no constructor sets one.
            if (aVsTextView != vsTextView)
            {
                vsTextView = aVsTextView;
            }

            // Every failure is swallowed, leaving the engine silently unsubscribed with a zero
            // cookie unless Advise already returned.
            try
            {
                IVsTextLines buff;
                int hr = vsTextView.GetBuffer(out buff);
                if (hr == VSConstants.S_OK)
                {
                    IConnectionPointContainer container = buff as IConnectionPointContainer;
                    if (container != null)
                    {
                        // The interface GUID selects the buffer's undo-commit connection point.
                        Guid sinkGuid = typeof(IVsUndoRedoClusterWithCommitEvents).GUID;
                        container.FindConnectionPoint(ref sinkGuid, out connectionPoint);
                        if (connectionPoint != null)
                        {
                            connectionPoint.Advise(this, out cookieEvents);
                        }
                    }
                }
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// Stops the engine.
        /// </summary>
        public void StopEngine()
        {
            // A zero cookie means not subscribed, so repeated StopEngine or Dispose calls do
            // nothing extra.
            if (cookieEvents != 0 && connectionPoint != null)
            {
                connectionPoint.Unadvise(cookieEvents);
                cookieEvents = 0;
            }
        }
        /// <summary>
        /// Explicit implementation, so Dispose is reachable only through an IDisposable reference
        /// or using.
        /// </summary>
        void IDisposable.Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (!this.isDisposed)
            {
                // use mutex to make threadsafe against concurrent access for thread safe cleanup code
                // (although double disposing is no problem)
                lock (Mutex)
                {
                    // When disposing is false no COM call is made; the object is only marked
                    // disposed.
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
        #region IVsUndoRedoClusterWithCommitEvents Members

        /// <summary>
        /// Raised only when a cluster closes with a commit gesture; flags and changed spans are not
        /// passed on.
        /// </summary>
        void IVsUndoRedoClusterWithCommitEvents.OnUndoRedoClusterClosingWithCommitGesture(uint dwGestureFlags, TextSpan[] ptsChanged)
        {
            OnUndoRedoFired();
        }

        #endregion
    }
}
