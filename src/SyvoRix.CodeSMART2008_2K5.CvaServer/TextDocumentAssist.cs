/*
 * Finds the editor text view that belongs to an automation-model Window or TextDocument, and the
 * native window handle behind it. Lookups go through three layers. The first is a one-entry
 * shortcut for the last window asked about, and the second is a dictionary keyed by the window's
 * hash code. The last is a scan of the shell's document window frames for the frame whose
 * automation window is the one asked for, taking the primary view of its code window. A
 * window-event sink created in the constructor removes entries as windows close.
 */
namespace SyvoRix.CodeSMART2008_2K5.CvaServer
{
    using System;
    using Microsoft.VisualStudio;
    using Microsoft.VisualStudio.TextManager.Interop;
    using Microsoft.VisualStudio.Shell.Interop;
    using Microsoft.VisualStudio.Shell;
    using System.Collections.Generic;
    using EnvDTE;
    using System.ComponentModel.Design;

    public class TextDocumentAssist
    {
        /// <summary>
        /// Wraps the IDE object as a native service provider, used to fetch the text manager and
        /// the UI shell.
        /// </summary>
        private IServiceProvider _sysServiceProvider;
        private IVsTextManager _vsTextManager;
        private PelvoRio.CWindowHandler windowEventsSink;
        /// <summary>
        /// Maps Window.GetHashCode() to the text view found for that window; entries are removed by
        /// the closing handler and cleared by Shutdown.
        /// </summary>
        private Dictionary<int, IVsTextView> _cache;
        /// <summary>
        /// Together with _lastVsTextView, answers a repeated request for the same window without
        /// touching the dictionary.
        /// </summary>
        private Window _lastWindow = null;
        private IVsTextView _lastVsTextView = null;

        /// <summary>
        /// Takes the IDE, and watches window closing to keep the text view cache current.
        /// </summary>
        public TextDocumentAssist(DTE dte)
        {
            _sysServiceProvider = new ServiceProvider((Microsoft.VisualStudio.OLE.Interop.IServiceProvider)dte);
            _vsTextManager = (IVsTextManager)_sysServiceProvider.GetService(typeof(SVsTextManager));
            _cache = new Dictionary<int, IVsTextView>();
            windowEventsSink = new PelvoRio.CWindowHandler();
            windowEventsSink.Init(ref dte);
            windowEventsSink.WindowClosing += windowEventsSink_WindowClosing;
        }

        /// <summary>
        /// Stops watching the windows and drops the cached views (the connector calls it when the engine stops).
        /// </summary>
        public void Shutdown()
        {
            windowEventsSink.WindowClosing -= windowEventsSink_WindowClosing;
            windowEventsSink.Shutdown();
            _cache.Clear();
            _lastWindow = null;
            _lastVsTextView = null;
        }

        /// <summary>
        /// Executed when some window is being closed.
        /// </summary>
        /// <param name="window"></param>
        private void windowEventsSink_WindowClosing(Window window)
        {
            // Clears the dictionary entry and, when it matches, the last-window shortcut, so
            // neither returns a view for a closed window.
            int hashValue = window.GetHashCode();
            if (_cache.ContainsKey(hashValue))
            {
                _cache.Remove(hashValue);
            }
            if (window == _lastWindow)
            {
                _lastWindow = null;
                _lastVsTextView = null;
            }
        }

        /// <summary>
        /// Returns null when no window is chosen or the automation calls throw.
        /// </summary>
        public IVsTextView GetTextView(TextDocument textDocument)
        {
            Window wind = null;
            try
            {
                Windows winds = textDocument.Parent.Windows;
                // A single window is used as is, even if it is a designer; with several, the first
                // whose Object is not an IDesignerHost is chosen.
                if (winds.Count == 1)
                {
                    wind = winds.Item(1);
                }
                else
                {
                    // Automation collections are indexed from 1 to Count.
                    for (int idx = 1; idx <= winds.Count; idx++)
                    {
                        Window wi = winds.Item(idx);
                        IDesignerHost dh = null;
                        dh = wi.Object as IDesignerHost;
                        if (dh != null)
                            continue;
                        wind = wi;
                        break;
                    }
                }
            }
            catch { }

            return GetTextView(wind);
        }

        public IVsTextView GetTextView(Window window)
        {
            if (window == null)
                return null;
            if (window == _lastWindow)
            { //support serialization caching the last returned textview
                return _lastVsTextView;
            }

            IVsTextView tvAux = null;
            int hashValue = window.GetHashCode();
            if (_cache.ContainsKey(hashValue))
            {
                if (_cache.TryGetValue(hashValue, out tvAux))
                {
                    _lastWindow = window;
                    _lastVsTextView = tvAux;
                    return tvAux;
                }
                else
                {
                    _cache.Remove(hashValue);
                }
            }

            IEnumWindowFrames windowFramesEnum = null;
            IVsUIShell myShell;
            try
            {
                // Any failure getting the shell or its frame enumerator ends the lookup with null.
                myShell = (IVsUIShell)_sysServiceProvider.GetService(typeof(SVsUIShell));
                myShell.GetDocumentWindowEnum(out windowFramesEnum);
            }
            catch { windowFramesEnum = null; }

            if (windowFramesEnum == null)
                return null;

            uint actualCount;
            const uint count = 255;
            IVsWindowFrame[] frames = new IVsWindowFrame[count];

            const int WINDOWFRAMEPROP_WINDOW = -5003;
            const int WINDOWFRAMEPROP_VIEWHANDLE = -3001;

            // One Next call fetches at most 255 frames; S_FALSE means fewer came back than were
            // asked for, so both codes are accepted and actualCount says how many are valid.
            int hres = windowFramesEnum.Next(count, frames, out actualCount);
            if (hres == VSConstants.S_OK || hres == VSConstants.S_FALSE)
            {
                if (actualCount == 0)
                    return null;

                object p;
                object docView;

                for (int i = 0; i < actualCount; i++)
                {
                    p = null;
                    IVsWindowFrame frame = frames[i];
                    if (frame.GetProperty(WINDOWFRAMEPROP_WINDOW, out p) == VSConstants.S_OK)
                    {
                        Window dteWindow = p as Window;
                        // Matching uses reference equality between the frame's automation window
                        // and the one passed in.
                        if (dteWindow == window)
                        {
                            docView = null;
                            // The first matching frame decides the result: if it has no view, or
                            // its view is not a code window, the method returns null without
                            // checking later frames.
                            if (frame.GetProperty(WINDOWFRAMEPROP_VIEWHANDLE, out docView) == VSConstants.S_OK)
                            {
                                if (docView != null)
                                {
                                    IVsCodeWindow codeWindow = docView as IVsCodeWindow;
                                    if (codeWindow != null)
                                    {
                                        if (codeWindow.GetPrimaryView(out tvAux) == VSConstants.S_OK)
                                        {
                                            _lastWindow = window;
                                            _lastVsTextView = tvAux;
                                            try
                                            {
                                                // Add throws on a duplicate key; the exception is
                                                // swallowed and the view is still returned.
                                                _cache.Add(hashValue, tvAux);
                                            }
                                            catch { }
                                            return tvAux;
                                        }
                                    }
                                    return null;
                                }
                                return null;
                            }
                        }
                    }
                }
            }

            return null;
        }

        public int GetWindowHandle(Window window)
        {
            // 0 stands for no text view; the handle is narrowed to int.
            IVsTextView tvAux = GetTextView(window);
            if (tvAux == null)
                return 0;
            return (int)tvAux.GetWindowHandle();
        }

        public int GetActiveWindowHandle()
        {
            IVsTextView curTextView = null;
            // The first argument 1 asks only for a view that has focus; when there is none, the
            // method returns 0.
            _vsTextManager.GetActiveView(1, null, out curTextView);
            if (curTextView != null)
                return (int)curTextView.GetWindowHandle();
            return 0;
        }
    }
}
