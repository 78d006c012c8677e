using System;
using System.ComponentModel.Design;
using Microsoft.Win32;
using System.Drawing;
using System.Collections.Generic;
using System.Diagnostics;
using EnvDTE;
using EnvDTE80;
using Microsoft.VisualStudio.TextManager.Interop;
using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Editor;
using Microsoft.VisualStudio.OLE.Interop;
using Microsoft.VisualStudio;
using TextDocument = EnvDTE.TextDocument;
using System.Linq;
using DraraRen;
using EvveTia;

namespace SyvoRix.CodeSMART10.VtenGoodies
{
    /// <summary>
    /// This class serves as a bridge between the EnvDte API to the VSIP API.
    /// Which means that given a TextDocument instance, the IVsTextView associated with it may
    /// be obtained through the <method>GetVsTextView</method>.
    /// </summary>
    public sealed class EnvDteToVsip
    {
        #region --- private vars and properties
        private System.IServiceProvider _sysServiceProvider = null;
        private IVsTextManager _vsTextManager = null;
        // sink for WndProc CodeEditor messages
        private CWindowHandler windowEventsSink;
        // caching text views
        private Dictionary<int, IVsTextView> _cache = null;
        private Window _lastWindow = null;
        private IVsTextView _lastVsTextView = null;

        private DTE2 _dte = null;
        private CAppSettings _oAppSettings_HKCU = null;

        /// <summary>
        /// Created when the type is first used; with the constructor private, every caller shares
        /// this one instance, its cache and its last-window fields.
        /// </summary>
        private static EnvDteToVsip _instance = new EnvDteToVsip();

        private const int THEMEKIND_BLUE = 1;
        private const int THEMEKIND_DARK = 2;
        private const int THEMEKIND_LIGHT = 3;
        #endregion
        #region --- construct / destruct / static methods

        /// <summary>
        /// All service, cache and settings fields start null, and Initialized starts false.
        /// </summary>
        private EnvDteToVsip()
        {
            this.Initialized = false;
        }

        /// <summary>Gets the single instance</summary>
        public static EnvDteToVsip Instance
        {
            get { return _instance; }
        }

        public Boolean Initialized { get; set; }

        /// <summary>
        /// Takes the IDE and the user settings store, and watches window closing to keep the
        /// text view cache current.
        /// </summary>
        public void Init(DTE2 dte, CAppSettings oAppSettings_HKCU)
        {
            _dte = dte;
            _oAppSettings_HKCU = oAppSettings_HKCU;
            _sysServiceProvider = new ServiceProvider((Microsoft.VisualStudio.OLE.Interop.IServiceProvider)dte);
            _cache = new Dictionary<int, IVsTextView>();

            windowEventsSink = new CWindowHandler();
            windowEventsSink.Init(ref dte);
            windowEventsSink.WindowClosing += windowEventsSink_WindowClosing;
            this.Initialized = true;
        }
        #endregion

        /// <summary>
        /// Gets the theme identification and colors used to display source code in the editor
        /// and stores them in the user portion of the registry.
        /// </summary>
        public void AnalyzeVisualTheme()
        {
            // Without a settings store there is nowhere to save, so nothing is read either.
            if (this._oAppSettings_HKCU == null)
                return;

            bool default_theme = true;
            int themeKind = THEMEKIND_BLUE;

            // Get access to the environment fonts and colors interface
            IVsFontAndColorStorage fncInterface = (IVsFontAndColorStorage)_sysServiceProvider.GetService(typeof(SVsFontAndColorStorage));

            // GetItem fills an array supplied by the caller; one slot holds the single item asked
            // for.
            ColorableItemInfo[] pColorInfo = new ColorableItemInfo[1];
            Guid guidTextCategory = DefGuidList.guidTextEditorFontCategory;

            // Text editor is text category
            fncInterface.OpenCategory(ref guidTextCategory, (uint)(__FCSTORAGEFLAGS.FCSF_READONLY | __FCSTORAGEFLAGS.FCSF_LOADDEFAULTS | __FCSTORAGEFLAGS.FCSF_NOAUTOCOLORS));

            // Get the plain text color info

            fncInterface.GetItem("Plain Text", pColorInfo);

            // We have the info about User default background and foreground
            Color BGColor = ColorTranslator.FromOle((Int32)pColorInfo[0].crBackground);
            // Both values are COLORREF, which FromOle reads as 0x00BBGGRR, so 0x00FFFFFF gives
            // white.
            Color FGColor = ColorTranslator.FromOle((Int32)pColorInfo[0].crForeground);

            // Close the editor category.
            fncInterface.CloseCategory();

            string VSCurrentTheme = String.Empty;
            // The key is opened read-only. If it is missing, the theme ID stays empty, no case
            // below matches, and the colour test decides.
            RegistryKey RootKey = Registry.CurrentUser.OpenSubKey(this._dte.RegistryRoot + @"\General", false);

            // Default Blue theme = de3dbbcd-f642-433c-8353-8f1df4370aba
            // Default Dark theme = 1ded0138-47ce-435e-84ef-9ec1f439b749
            // Default Light theme = a4d6a176-b948-4b29-8c66-53c97a1ed7d0
            //get the theme ID
            if (RootKey != null)
            {
                VSCurrentTheme = RootKey.GetValue("CurrentTheme", String.Empty).ToString();
            }
            // Only these three IDs count as known themes; any other ID, or none, leaves
            // default_theme true.
            switch (VSCurrentTheme)
            {
                case "de3dbbcd-f642-433c-8353-8f1df4370aba":
                    themeKind = THEMEKIND_BLUE;
                    default_theme = false;
                    break;
                case "1ded0138-47ce-435e-84ef-9ec1f439b749":
                    themeKind = THEMEKIND_DARK;
                    default_theme = false;
                    break;
                case "a4d6a176-b948-4b29-8c66-53c97a1ed7d0":
                    themeKind = THEMEKIND_LIGHT;
                    default_theme = false;
                    break;
            }

            // The average uses integer division. (30,30,30) averages 30 and gives DARK;
            // (100,100,101) averages 100 and gives BLUE.
            if (default_theme == true)
            {
                //- Measure colors: a light background keeps the blue theme, otherwise dark.
                if (((BGColor.R + BGColor.G + BGColor.B) / 3) >= 100)
                    themeKind = THEMEKIND_BLUE;
                else
                    themeKind = THEMEKIND_DARK;
            }

            // The theme is stored as 1, 2 or 3 in the "Settings" section, followed by the six
            // colour components, each 0 to 255.
            this.SaveThemeSetting("ThemeKind", themeKind);

            //--- Save colors in the settings file
            this.SaveThemeSetting("EditorR", BGColor.R);
            this.SaveThemeSetting("EditorG", BGColor.G);
            this.SaveThemeSetting("EditorB", BGColor.B);
            this.SaveThemeSetting("EditorRF", FGColor.R);
            this.SaveThemeSetting("EditorGF", FGColor.G);
            this.SaveThemeSetting("EditorBF", FGColor.B);
        }

        private void SaveThemeSetting(string key, object value)
        {
            string section = "Settings";
            // The arguments are passed by ref, so the section name needs a variable of its own.
            this._oAppSettings_HKCU.SaveSetting(ref section, ref key, ref value);
        }

        /// <summary>
        /// Removes the closing window from the cache and from the last-window fields, so its text
        /// view is not handed out again.
        /// </summary>
        private void windowEventsSink_WindowClosing(Window window)
        {
            // The key is computed the same way as in GetTextView, or the cached entry would not be
            // found.
            int key = ((object)window).GetHashCode();

            if (_cache.ContainsKey(key))
            {
                _cache.Remove(key);
            }
            if ((object)window == (object)_lastWindow)
            {
                _lastWindow = null;
                _lastVsTextView = null;
            }
        }

        #region --- Dte to Vsip translation methods

        /// <summary>
        /// Given a window, which must be visible, to obtain a VsTextView
        /// </summary>
        /// <returns>An instance of an object implementing IVsTextView.
        /// If the window doesn't have one (ie. is not a text editor window),
        /// returns null.</returns>
        public IVsTextView GetVsTextView(TextDocument textDocument)
        {
            // Stays null if the document has no windows, if every window hosts a designer, or if a
            // COM call throws; GetTextView then returns null.
            Window window = null;

            try
            {
                EnvDTE.Windows windows = textDocument.Parent.Windows;
                //Get the only window or the first non-designer window
                if (windows.Count == 1)
                {
                    window = windows.Item(1);
                }
                else
                {
                    // Windows is indexed from 1 to Count. A lone window is taken even if it hosts
                    // a designer; with several windows, the first one that is not an IDesignerHost
                    // wins.
                    for (int i = 1; i <= windows.Count; i++)
                    {
                        Window currentWindow = windows.Item(i);
                        if (!(currentWindow.Object is IDesignerHost))
                        {
                            window = currentWindow;
                            break;
                        }
                    }
                }

            }
            catch { }
            // and translate it

            return GetTextView(window);
        }

        /// <summary>
        /// If you already have a VS window with the caption that contains the text,
        /// you can directly query the text from it.
        /// </summary>
        /// <returns>An instance of an object implementing IVsTextView.
        /// If the window doesn't have one (ie. is not a text editor window),
        /// returns null</returns>
        public IVsTextView GetTextView(EnvDTE.Window window)
        {
            if (window == null)
            {
                Trace.Write("GetTextView: NULL window, exiting");
                return null;
            }

            // is this the same as the last window?
            if (window == _lastWindow)
            {
                // yes, so use the same text view
                return _lastVsTextView;
            }

            IVsTextView vTextView = null;
            // The cache is keyed by hash code, so the closing handler has to compute the key the
            // same way to evict the entry.
            int key = window.GetHashCode();
            // try to find the view in cache
            if (_cache.ContainsKey(key))
            {
                // A cache hit also becomes the last window, so the next call for the same window
                // skips the dictionary.
                if (_cache.TryGetValue(key, out vTextView))
                {
                    // setup last window and text view
                    _lastWindow = window;
                    _lastVsTextView = vTextView;
                    return vTextView;
                }
                else
                {
                    // remove window from cache and search it again
                    _cache.Remove(key);
                }
            }

            //Get VsUiShell and execute GetDocumentWindowEnum
            IEnumWindowFrames winEnum = null;
            // Any failure getting the shell or the enumerator is treated as if no enumerator came
            // back.
            try
            {
                IVsUIShell uiShell = (IVsUIShell)_sysServiceProvider.GetService(typeof(SVsUIShell));
                uiShell.GetDocumentWindowEnum(out winEnum);
            }
            catch
            {
                winEnum = null;
            }

            if (winEnum == null)
            {
                Trace.Write("GetTextView: <GetDocumentWindowEnum> returned NULL, exiting");
                return null;
            }

            // loop through window frames until we find the correct window
            uint sizeRequested = 255;
            uint pSizeObtained;
            // A single Next call fetches at most 255 document frames, and windows beyond those are
            // not searched.
            IVsWindowFrame[] aFrames = new IVsWindowFrame[256];

            int ret = winEnum.Next(sizeRequested, aFrames, out pSizeObtained);

            // S_FALSE only means fewer frames came back than were requested. In both cases the
            // first pSizeObtained entries are valid.
            if (ret == VSConstants.S_OK || ret == VSConstants.S_FALSE)
            {
                if (pSizeObtained == 0)
                    return null;

                // window frame properties
                Object windowObject;
                Object windowCodeWindow;
                int VSFPROPID_ExtWindowObject = -5003;
                int VSFPROPID_DocView = -3001;

                for (int i = 0; i < pSizeObtained; i++)
                {
                    windowObject = null;

                    IVsWindowFrame f = aFrames[i];

                    // Frames whose extensibility window object cannot be read are skipped. A match
                    // needs the very Window the caller passed.
                    if (f.GetProperty(VSFPROPID_ExtWindowObject, out windowObject) == VSConstants.S_OK)
                    {
                        if ((windowObject as Window) == window)
                        {
                            //Find the first DocumentWindow that contains our text:
                            windowCodeWindow = null;

                            if (f.GetProperty(VSFPROPID_DocView, out windowCodeWindow) == VSConstants.S_OK)
                            {
                                if (windowCodeWindow != null)
                                {
                                    IVsCodeWindow codeWindow = windowCodeWindow as IVsCodeWindow;

                                    if (codeWindow != null)
                                    {
                                        // Only the primary view is returned; a split window's
                                        // second pane is ignored.
                                        if (codeWindow.GetPrimaryView(out vTextView) == VSConstants.S_OK)
                                        {
                                            // setup last window and text view
                                            _lastWindow = window;
                                            _lastVsTextView = vTextView;

                                            // store in cache
                                            try
                                            {
                                                // Add throws on a duplicate key. That failure is
                                                // ignored because the view is already held as the
                                                // last one and is returned anyway.
                                                _cache.Add(key, vTextView);
                                            }
                                            catch
                                            { }

                                            return vTextView;
                                        }
                                        else
                                        {
                                            Trace.Write("GetTextView: code window found but <GetPrimaryView> returned an error, exiting (" + window.Caption + ")");
                                            return null;
                                        }
                                    }
                                    else
                                    {
                                        Trace.Write("GetTextView: document window found but <vsCodeWindow> is null, exiting...");
                                        return null;
                                    }
                                }
                                else
                                {
                                    Trace.Write("GetTextView: document window found but <poutDocView> is null, exiting...");
                                    return null;
                                }
                            }
                        }
                    }
                }

                // No frame matched. A miss is not cached, so the next call searches the frames
                // again.
                Trace.Write("GetTextView: NOT FOUND (" + window.Caption + ")");
            }

            return null;
        }
        #endregion

        /// <summary>
        /// If your VSIP package is somehow activating the source viewer,
        /// or you are sure the source viewer (or a text box) is active
        /// (i.e. it has the keyboard focus), you can call this method
        /// to get the text view of the source viewer.
        /// </summary>
        /// <returns>An instance of an object implementing IVsTextView.
        /// If the window doesn't have one (ie. is not a text editor window),
        /// returns null</returns>
        public IVsTextView GetActiveVsTextView()
        {
            IVsTextView vTextView = null;
            // The active window may be a tool window; GetTextView returns null for any window that
            // no document frame matches.
            Window window = _dte.ActiveWindow;

            if (window != null)
            {
                vTextView = this.GetTextView(window);
            }
            return vTextView;
        }
    }
}
