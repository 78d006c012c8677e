/*
 * Subscribes to text-image change notifications on the buffer behind one text view and raises
 * TextImageChanged for each one. StartEngine finds the buffer's IVsTextImageEvents connection
 * point, calls Advise and keeps the cookie. StopEngine or Dispose calls Unadvise with it. The
 * start, end and new-end addresses of a change are not passed on.
 */
namespace SyvoRix.CodeSMART2008_2K5.CvaServer
{
    using System;
    using Microsoft.VisualStudio.Shell.Interop;
    using System.Runtime.InteropServices;
    using Microsoft.VisualStudio;
    using Microsoft.VisualStudio.OLE.Interop;
    using Microsoft.VisualStudio.TextManager.Interop;

    public class TextImageListener :
        IVsTextImageEvents, IDisposable
    {

        /// <summary>
        /// Raised with null event arguments, so handlers must not read from them.
        /// </summary>
        public event EventHandler<EventArgs> TextImageChanged;
        private static volatile object Mutex = new object();
        private bool isDisposed = false;
        /// <summary>
        /// 0 means not subscribed; StopEngine checks it before Unadvise and resets it afterwards,
        /// so stopping twice does nothing.
        /// </summary>
        private uint cookieTextImageEvents = 0;
        private IConnectionPoint connectionPointTextImage = null;
        private IVsTextView vsTextView;


        public virtual void OnTextImageChanged()
        {
            if (TextImageChanged != null)
            {
                TextImageChanged(this, null);
            }
        }

        //
        // constructors and destructors
        //
        public TextImageListener()
        { }

        public TextImageListener(IVsTextView textView)
        {
            vsTextView = textView;
        }

        //
        // public methods
        //
        public void StartEngine()
        {
            StartEngine(vsTextView);
        }

        /// <summary>
        /// Needs a non-null view, passed here or set by the constructor; with no buffer or no
        /// connection point, the listener stays unsubscribed and the cookie stays 0.
        /// </summary>
        public void StartEngine(IVsTextView aVsTextView)
        {
            if (aVsTextView != vsTextView)
                vsTextView = aVsTextView;

            IVsTextLines pBuffer;
            if (vsTextView.GetBuffer(out pBuffer) == VSConstants.S_OK)
            {
                IConnectionPointContainer connectionPointContainer =
                    pBuffer as IConnectionPointContainer;
                if (connectionPointContainer != null)
                {
                    Guid guid = typeof(IVsTextImageEvents).GUID;
                    connectionPointContainer.FindConnectionPoint(
                        ref guid, out connectionPointTextImage);
                    if (connectionPointTextImage != null)
                    {
                        connectionPointTextImage.Advise(
                            this, out cookieTextImageEvents);
                    }
                }
            }
        }

        void IDisposable.Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        public void StopEngine()
        {
            if ((cookieTextImageEvents != 0) &&
                (connectionPointTextImage) != null)
            {
                connectionPointTextImage.Unadvise(cookieTextImageEvents);
                cookieTextImageEvents = 0;
            }
        }

        //protected methods
        protected virtual void Dispose(bool disposing)
        {
            // isDisposed makes the teardown run once; Mutex is static and shared by every
            // instance.
            if (!isDisposed)
            {
                lock (Mutex)
                {
                    if (disposing)
                    {
                        StopEngine();
                    }

                    isDisposed = true;
                }
            }
        }

        //
        // IVsTextImageEvents interface methods
        //
        void IVsTextImageEvents.OnTextChange(TextAddress taStart,
            TextAddress taEnd, TextAddress taNewEnd)
        {
            // Fires for every change, with no filtering by range.
            OnTextImageChanged();
        }
    }
}
