/*
 * Watches the text buffer behind one text view for committed edits and reports each one as a
 * TextBufferChanged event describing the kind of edit. StartEngine gets the buffer and keeps it in
 * m_vsTextLines. It then advises this object on the buffer's connection points for preliminary and
 * final commit events, each with its own cookie. Only the final callback does work: it classifies
 * the gesture flags, reads the text of the first changed span to see whether it holds anything but
 * whitespace, and raises the event. StopEngine and Dispose unadvise both connections.
 */
namespace SyvoRix.CodeSMART2008_2K5.CvaServer
{
    using System;
    using Microsoft.VisualStudio;
    using Microsoft.VisualStudio.OLE.Interop;
    using Microsoft.VisualStudio.TextManager.Interop;
    using System.Runtime.InteropServices;

    public class TextBufferListener :
        IVsPreliminaryTextChangeCommitEvents,
        IVsFinalTextChangeCommitEvents, IDisposable
    {
        /// <summary>
        /// Carries the classification made in the final commit callback: whether the changed text
        /// is non-blank, whether one of the newline-group gesture bits was set, whether an
        /// overwrite or token-delete bit was set, and the start line of the first changed span (-1
        /// when there is none).
        /// </summary>
        public class OnTextBufferChangedEventEventArgs : EventArgs
        {
            public OnTextBufferChangedEventEventArgs(bool NonEmptyTextChanges, bool NewLine, bool BulkChanges, int iEndLine)
            {
                bNonEmptyTextChanges=NonEmptyTextChanges;
                this.bNewLine=NewLine;
                this.BulkChanges = BulkChanges;
                this.EndLine = iEndLine;
            }

            public readonly bool bNonEmptyTextChanges;
            public readonly bool bNewLine;
            public readonly int EndLine;
            public readonly bool BulkChanges;
        }

        /// <summary>
        /// Holds a single line number for TextBufferChanging.
        /// </summary>
        public class OnTextBufferChangingEventEventArgs : EventArgs
        {
            public OnTextBufferChangingEventEventArgs(int line)
            {
                EndLine = line;
            }
            public readonly int EndLine;

        }

        public event EventHandler<OnTextBufferChangedEventEventArgs> TextBufferChanged;
        public event EventHandler<OnTextBufferChangingEventEventArgs> TextBufferChanging;

        private static volatile object Mutex = new object();
        private bool isDisposed = false;
        private uint cookiePreliminaryTextChangeCommitEvents = 0;
        private uint cookieFinalTextChangeCommitEvents = 0;
        private IConnectionPoint connectionPointPreliminaryTextChange = null;
        private IConnectionPoint connectionPointFinalTextChange = null;
        private IVsTextView vsTextView;
        /// <summary>
        /// The buffer found by the last StartEngine, or null when GetBuffer failed; the final
        /// commit callback reads changed text from it and skips the read when it is null.
        /// </summary>
        private IVsTextLines m_vsTextLines;


        /// <summary>
        /// Win32 ANSI call that writes a string to the attached debugger's output; ODS wraps it.
        /// </summary>
        [DllImport("kernel32.dll")]
        private static extern void OutputDebugStringA(string s);

        public virtual void OnTextBufferChanged(OnTextBufferChangedEventEventArgs e)
        {
            if (TextBufferChanged != null)
            {
                TextBufferChanged(this, e);
            }
        }
        public virtual void OnTextBufferChanging(OnTextBufferChangingEventEventArgs e)
        {
            if (TextBufferChanging != null)
            {
                TextBufferChanging(this, e);
            }
        }

        //
        // constructors and destructors
        //
        public TextBufferListener()
        { }

        public TextBufferListener(IVsTextView textView)
        {
            vsTextView = textView;
        }

        public void StartEngine()
        {
            StartEngine(vsTextView);
        }
        /// <summary>
        /// Needs a non-null view, passed here or set by the constructor. The two subscriptions are
        /// attempted independently, so one can succeed while the other is not made; StopEngine
        /// checks each cookie separately.
        /// </summary>
        public void StartEngine(IVsTextView aVsTextView)
        {
            if (aVsTextView != vsTextView)
                vsTextView = aVsTextView;
            if (vsTextView.GetBuffer(out m_vsTextLines) == VSConstants.S_OK)
            {
                IConnectionPointContainer connectionPointContainer =
                    m_vsTextLines as IConnectionPointContainer;
                if (connectionPointContainer != null)
                {
                    Guid guid = typeof(IVsPreliminaryTextChangeCommitEvents).GUID;
                    connectionPointContainer.FindConnectionPoint(
                        ref guid, out connectionPointPreliminaryTextChange);
                    if (connectionPointPreliminaryTextChange != null)
                    {
                        connectionPointPreliminaryTextChange.Advise(
                            this, out cookiePreliminaryTextChangeCommitEvents);
                    }
                    guid = typeof(IVsFinalTextChangeCommitEvents).GUID;
                    connectionPointContainer.FindConnectionPoint(
                        ref guid, out connectionPointFinalTextChange);
                    if (connectionPointFinalTextChange != null)
                    {
                        connectionPointFinalTextChange.Advise(
                            this, out cookieFinalTextChangeCommitEvents);
                    }
                }
            }
            else
                m_vsTextLines = null;
        }
        /// <summary>
        /// Public static helper for debug tracing, callable without an instance.
        /// </summary>
        public static void ODS(string text)
        {
            TextBufferListener.OutputDebugStringA(text);
        }

        //
        // IVsFinalTextChangeCommitEvents Interface Methods
        //
        void IVsFinalTextChangeCommitEvents.OnChangesCommitted(
            uint dwGestureFlags, TextSpan[] ptsChanged)
        {
            // Gesture bits tested against dwGestureFlags; several can be set in one call.
            const uint CARRIAGE_RETURN = 1;
            const uint BACKSPACE = 2;
            const uint TYPING_GESTURE_OVERWRITE = 8;
            const uint PASTE_GESTURE = 16;
            const uint TYPING_GESTURE = 64;
            const uint TYPING_GESTURE_SIGNATURE_HELP = 128;
            const uint TYPING_GESTURE_EX_TOKEN_DELETE = 4096;

            bool bNonEmpty = false;
            // True if any of the paste, carriage-return, typing, backspace or signature-help bits
            // is set. For example, flags 64 (typing) give true, while flags 8 alone give false
            // here but true for bBulkChanges.
            bool bNewLine = (dwGestureFlags & PASTE_GESTURE) == PASTE_GESTURE
                || (dwGestureFlags & CARRIAGE_RETURN) == CARRIAGE_RETURN
                || (dwGestureFlags & TYPING_GESTURE) == TYPING_GESTURE
                || (dwGestureFlags & BACKSPACE) == BACKSPACE
                || (dwGestureFlags & TYPING_GESTURE_SIGNATURE_HELP) == TYPING_GESTURE_SIGNATURE_HELP;
            bool bBulkChanges = (dwGestureFlags & TYPING_GESTURE_OVERWRITE) == TYPING_GESTURE_OVERWRITE
                || (dwGestureFlags & TYPING_GESTURE_EX_TOKEN_DELETE) == TYPING_GESTURE_EX_TOKEN_DELETE;
            if (m_vsTextLines != null)
            {
                string text = "";
                // If GetLineText fails, or the span array is null or empty, the exception is
                // swallowed and the event is still raised.
                try
                {
                    m_vsTextLines.GetLineText(ptsChanged[0].iStartLine,
                        ptsChanged[0].iStartIndex,
                        ptsChanged[0].iEndLine,
                        ptsChanged[0].iEndIndex, out text);
                }
                catch
                {
                }
                // Whitespace-only text, such as a lone line break or a run of spaces, counts as
                // empty after Trim.
                bNonEmpty = text.Trim().Length > 0;
            }
            int iEndLine = -1;
            try
            {
                iEndLine = ptsChanged[0].iStartLine;
            }
            catch
            {
            }
            // Raised synchronously after every final commit, whatever the flags.
            OnTextBufferChanged(new OnTextBufferChangedEventEventArgs(bNonEmpty, bNewLine, bBulkChanges, iEndLine));
        }

        //
        // IVsPreliminaryTextChangeCommitEvents Interface Methods
        //
        void IVsPreliminaryTextChangeCommitEvents.OnChangesCommitted(
            uint dwGestureFlags, TextSpan[] ptsChanged)
        {
        }

        void IDisposable.Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Unadvises each connection whose cookie is set and resets that cookie to 0, so a repeat
        /// call does nothing.
        /// </summary>
        public void StopEngine()
        {
            if ((cookiePreliminaryTextChangeCommitEvents != 0) &&
                (connectionPointPreliminaryTextChange) != null)
            {
                connectionPointPreliminaryTextChange.Unadvise(
                    cookiePreliminaryTextChangeCommitEvents);
                cookiePreliminaryTextChangeCommitEvents = 0;
            }
            if ((cookieFinalTextChangeCommitEvents != 0) &&
                (connectionPointFinalTextChange) != null)
            {
                connectionPointFinalTextChange.Unadvise(
                    cookieFinalTextChangeCommitEvents);
                cookieFinalTextChangeCommitEvents = 0;
            }
        }

        //protected methods
        protected virtual void Dispose(bool disposing)
        {
            // Teardown runs once; the static Mutex is one lock shared by all instances.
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
    }
}
