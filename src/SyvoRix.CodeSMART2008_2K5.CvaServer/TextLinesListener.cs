/*
 * Subscribes to line-level change notifications on the buffer behind one text view and sorts each
 * change into one of two paths. StartEngine finds the buffer's IVsTextLinesEvents connection point
 * and advises this object. StopEngine or Dispose unadvises it with the stored cookie. When a
 * change moves the end line, LineChanged and then Changed are raised; otherwise LineEditing
 * reports the edited line. Attribute changes are ignored.
 */
namespace SyvoRix.CodeSMART2008_2K5.CvaServer
{
    using System;
    using Microsoft.VisualStudio.Shell.Interop;
    using System.Runtime.InteropServices;
    using Microsoft.VisualStudio;
    using Microsoft.VisualStudio.OLE.Interop;
    using Microsoft.VisualStudio.TextManager.Interop;

    public class TextLinesListener :
        IVsTextLinesEvents, IDisposable
    {
        /// <summary>
        /// Line reported for an edit whose end line did not move.
        /// </summary>
        public class LineEditingEventArgs : EventArgs
        {
            public LineEditingEventArgs(int value)
            {
                this.Line = value;
            }
            public readonly int Line;
        }
        /// <summary>
        /// Line reported when the end line moved: the old end line plus one.
        /// </summary>
        public class LineChangedEventArgs : EventArgs
        {
            public LineChangedEventArgs(int intLine)
            {
                this.Line = intLine;
            }

            public readonly int Line;
        }

        /// <summary>
        /// Raised with null arguments right after LineChanged.
        /// </summary>
        public event EventHandler<EventArgs> Changed;
        public event EventHandler<LineEditingEventArgs> LineEditing;
        public event EventHandler<LineChangedEventArgs> LineChanged;

        private static volatile object Mutex = new object();
        private bool isDisposed = false;
        /// <summary>
        /// 0 means not subscribed; StopEngine relies on it.
        /// </summary>
        private uint cookieEvents = 0;
        private IConnectionPoint connectionPoint = null;
        private IVsTextView vsTextView;


        protected virtual void OnChanged()
        {
            if (Changed != null)
            {
                Changed(this, null);
            }
        }

        protected virtual void OnLineEditing(int Line)
        {
            if (LineEditing != null)
            {
                LineEditing(this, new TextLinesListener.LineEditingEventArgs(Line));
            }
        }

        protected virtual void OnLineChanged(LineChangedEventArgs e)
        {
            if (LineChanged != null)
            {
                LineChanged(this, e);
            }
        }

        //
        // constructors and destructors
        //
        public TextLinesListener()
        { }

        public TextLinesListener(IVsTextView textView)
        {
            vsTextView = textView;
        }

        //
        // public methods
        //
        public void StartEngine(IVsTextView aVsTextView)
        {
            // A null view here and in the constructor makes GetBuffer throw; passing a different
            // view replaces the stored one.
            if (aVsTextView != vsTextView)
                vsTextView = aVsTextView;

            IVsTextLines pBuffer;
            if (vsTextView.GetBuffer(out pBuffer) == VSConstants.S_OK)
            {
                IConnectionPointContainer connectionPointContainer =
                    pBuffer as IConnectionPointContainer;
                if (connectionPointContainer != null)
                {
                    Guid guid = typeof(IVsTextLinesEvents).GUID;
                    connectionPointContainer.FindConnectionPoint(
                        ref guid, out connectionPoint);
                    if (connectionPoint != null)
                    {
                        connectionPoint.Advise(
                            this, out cookieEvents);
                    }
                }
            }
        }

        public void StartEngine()
        {
            StartEngine(vsTextView);
        }

        //
        // IVsTextLinesEvents interface methods
        //
        void IVsTextLinesEvents.OnChangeLineAttributes(
            int iFirstLine, int iLastLine)
        {
        }
        void IVsTextLinesEvents.OnChangeLineText(
            TextLineChange[] pTextLineChange, int fLast)
        {
            if (pTextLineChange[0].iNewEndLine != pTextLineChange[0].iOldEndLine)
            {
                OnLineChanged(new LineChangedEventArgs(pTextLineChange[0].iOldEndLine + 1));
                OnChanged();
                // Returning here means an edit that moves the end line never also raises
                // LineEditing.
                return;
            }
            OnLineEditing(pTextLineChange[0].iNewEndLine);
        }

        void IDisposable.Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        public void StopEngine()
        {
            if ((cookieEvents != 0) &&
                (connectionPoint) != null)
            {
                connectionPoint.Unadvise(cookieEvents);
                cookieEvents = 0;
            }
        }

        //protected methods
        protected virtual void Dispose(bool disposing)
        {
            if (!isDisposed)
            {
                // Teardown runs once; the static Mutex is one lock shared by every instance.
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
    }
}
