/*
 * Subscribes to hidden-region (outlining) notifications on the text buffer behind one text view
 * and turns each one into a plain .NET event. A caller builds it with a view and calls
 * StartEngine, which finds the buffer's connection point for IVsHiddenTextClient, calls Advise and
 * keeps the cookie. It then handles HiddenRegionChanged. StopEngine or Dispose calls Unadvise with
 * the stored cookie. Every other client callback does nothing and reports S_OK.
 */
namespace SyvoRix.CodeSMART2008_2K5.CvaServer
{
    using System;
    using Microsoft.VisualStudio.Shell.Interop;
    using System.Runtime.InteropServices;
    using Microsoft.VisualStudio;
    using Microsoft.VisualStudio.OLE.Interop;
    using Microsoft.VisualStudio.TextManager.Interop;


    public class HiddenTextListener :
        IVsHiddenTextClient, IDisposable
    {
        /// <summary>
        /// Raised with null event arguments for every hidden-region change, whatever the event
        /// code, so handlers must not read from them.
        /// </summary>
        public event EventHandler<EventArgs> HiddenRegionChanged;
        /// <summary>
        /// Static, so one lock object is shared by every instance of this class; Dispose takes it
        /// around its teardown.
        /// </summary>
        private static volatile object Mutex = new object();
        private bool isDisposed = false;
        /// <summary>
        /// Connection cookie returned by Advise; 0 means not subscribed, and StopEngine relies on
        /// that to skip Unadvise.
        /// </summary>
        private uint cookieHiddenTextClient = 0;
        private IConnectionPoint connectionPointHiddenTextClient = null;
        private IVsTextView vsTextView;


        public virtual void OnHiddenRegionChanged()
        {
            if (HiddenRegionChanged != null)
            {
                HiddenRegionChanged(this, null);
            }
        }

        //
        // constructors and destructors
        //
        public HiddenTextListener()
        { }

        public HiddenTextListener(IVsTextView textView)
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
        /// Needs a non-null view, either passed here or set by the constructor, because GetBuffer
        /// is called on it directly; passing a different view replaces the stored one. If GetBuffer
        /// fails or the buffer exposes no such connection point, nothing is subscribed and the
        /// cookie stays 0.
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
                    Guid guid = typeof(IVsHiddenTextClient).GUID;
                    connectionPointContainer.FindConnectionPoint(
                        ref guid, out connectionPointHiddenTextClient);
                    if (connectionPointHiddenTextClient != null)
                    {
                        connectionPointHiddenTextClient.Advise(
                            this, out cookieHiddenTextClient);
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
        /// A second call does nothing, because the cookie is reset to 0 after Unadvise.
        /// </summary>
        public void StopEngine()
        {
            if ((cookieHiddenTextClient != 0) &&
                (connectionPointHiddenTextClient) != null)
            {
                connectionPointHiddenTextClient.Unadvise(
                    cookieHiddenTextClient);
                cookieHiddenTextClient = 0;
            }
        }

        //protected methods
        protected virtual void Dispose(bool disposing)
        {
            // isDisposed makes the teardown run once; a later Dispose returns at once.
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

        int IVsHiddenTextClient.ExecMarkerCommand(IVsHiddenRegion pHidReg,
            int iItem)
        {
            return VSConstants.S_OK;
        }
        int IVsHiddenTextClient.GetMarkerCommandInfo(
            IVsHiddenRegion pHidReg, int iItem, string[] pbstrText,
            uint[] pcmdf)
        {
            return VSConstants.S_OK;
        }

        int IVsHiddenTextClient.GetTipText(IVsHiddenRegion pHidReg,
            string[] pbstrText)
        {
            return VSConstants.S_OK;
        }

        int IVsHiddenTextClient.MakeBaseSpanVisible(IVsHiddenRegion pHidReg,
            TextSpan[] pBaseSpan)
        {
            return VSConstants.S_OK;
        }

        void IVsHiddenTextClient.OnBeforeSessionEnd()
        {
        }

        void IVsHiddenTextClient.OnHiddenRegionChange(
            IVsHiddenRegion pHidReg, HIDDEN_REGION_EVENT EventCode,
            int fBufferModifiable)
        {
            // Forwards to OnHiddenRegionChanged, ignoring the region, the event code and the
            // modifiable flag.
            OnHiddenRegionChanged();
        }
    }
}
