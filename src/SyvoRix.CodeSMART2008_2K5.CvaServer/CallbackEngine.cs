using System;
using System.Runtime.InteropServices;
using Microsoft.VisualStudio;
using Microsoft.VisualStudio.TextManager.Interop;
using IOleServiceProvider = Microsoft.VisualStudio.OLE.Interop.IServiceProvider;
using System.Collections.Generic;

namespace SyvoRix.CodeSMART2008_2K5.CvaServer
{
    /// <summary>
    /// Hands the native helper library a set of callbacks that answer questions
    /// about the registered editor text views
    /// </summary>
    public class CallbackEngine
    {
		EnvDTE80.DTE2 _dte2;
        EnvDTE.AddIn _addInInstance;
        IOleServiceProvider _oleServiceProvider;
        System.IServiceProvider _sysServiceProvider;
        Dictionary<int,IVsTextView> _textviewdict = new Dictionary<int,IVsTextView>();
        Microsoft.VisualStudio.OLE.Interop.POINT[] _ptOut = new Microsoft.VisualStudio.OLE.Interop.POINT[1];
        int iLastNonZeroLineHeight = 15; // continue giving non-zero lineheight as long as needed

        const int SB_HORZ = 0;
        const int SB_VERT = 1;
        const int E_STRING_NOT_OPEN = -2147213307;

        public CallbackEngine(EnvDTE80.DTE2 dte2, EnvDTE.AddIn addin) {
			_dte2 = dte2;
			_addInInstance = addin;
            _oleServiceProvider = _dte2 as IOleServiceProvider;
            _sysServiceProvider = new Microsoft.VisualStudio.Shell.ServiceProvider(_dte2 as IOleServiceProvider);
            Initialize();
        }


        // Int32 for the definition of HWND
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int         IsLnInViewDelegate(int hwnd, int ln);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int         GetXYfromLCDelegate(int hwnd, int ln, int col, out int x, out int y);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int         GetLHDelegate(int hwnd);
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int         GetHScrollDelegate(int hwnd);

        // P/Invoke wrapper for the native helper library
        [DllImport("AxtCallHandlerNET.dll")]
        public static extern int    InitializeHelpers(GetXYfromLCDelegate d_GetXYfromLC,
                                                      IsLnInViewDelegate d_IsLnInView,
                                                      GetLHDelegate d_GetLH,
                                                      GetHScrollDelegate d_GetHScroll);

        // Private delegate instance of the callback
        GetXYfromLCDelegate d_GetXYfromLC;
        IsLnInViewDelegate d_IsLnInView;
        GetLHDelegate d_GetLH;
        GetHScrollDelegate d_GetHScroll;

        // remember last values from IsLnInView() to optimize calls
        int _last_hwnd_TextView;
        IVsTextView _last_TextView;

        /// <summary>
        /// Answers 1 when line ln of the view registered under hwnd falls inside the vertical
        /// scroll window, and 0 for an unknown hwnd, an unrendered view or any failed query.
        /// </summary>
        int IsLnInView_Executer(int hwnd, int ln)
        {
            IVsTextView textView = null;
           
            // A hit on the cached hwnd skips the dictionary lookup. RegisterTextView keeps the
            // cached view current when an hwnd is registered again.
            if (hwnd == _last_hwnd_TextView) {
                textView = _last_TextView;
            }
            else {
                if (_textviewdict.ContainsKey(hwnd)) {
                    textView = _textviewdict[hwnd];// It's an IVsTextView object
                    if (textView == null) return 0; // not found
                }
                else return 0;
                // save new "_last" ones
                _last_hwnd_TextView = hwnd;
                _last_TextView = textView;
            }
            int iBar = SB_VERT; // Scrollbar option we want to get, in this case Vertical
            int nMin, nLim, nPage, nPos; // vars to obtain: ignores values if NULL
            if (textView.GetScrollInfo(iBar, out nMin, out nLim, out nPage, out nPos) != 0) // E_INVALIDARG (pointer substituted is NULL) or isn't visible
                return 0; // E_FAIL if ill-formed request

            int bInView = 1; 
            IVsLayeredTextView lTextView = textView as IVsLayeredTextView;
            if (lTextView == null) return 0; // view not rendered 
            IVsTextLayer topLayer;
            if (lTextView.GetTopmostLayer(out topLayer) != 0) return 0;

            int topScreenLn = 0, topScreenLnPos = 0;
            int result = 0;
            // The base line is mapped through the topmost layer so that the comparison uses the
            // same line numbering as the scroll position.
            result = topLayer.BaseLineIndexToLocal(ln, 0, out topScreenLn, out topScreenLnPos);
            switch (result)
            {
                case 0: // S_OK
                    // The window runs from nPos to nPos + nPage, and both ends count as in view.
                    // With nPos 100 and nPage 30, lines that map to 100 through 130 give 1.
                    if ((topScreenLn < nPos) || (topScreenLn >  nPos + nPage)) bInView = 0; 
                    break;
                case E_STRING_NOT_OPEN:
                    bInView = 0;
                    break;
                default: // cannot determine, so assume it's not in view
                    bInView = 0;
                    break;

            }
            return bInView;
        }

        /// <summary>
        /// Fills x and y with the pixel position of (ln, col) and returns 1. On failure x and y
        /// stay 0 and it returns 0.
        /// </summary>
        int GetXYfromLC_Executer(int hwnd, int ln, int col, out int x, out int y)
        {
            x = y = 0;
            IVsTextView textView = null;
            // test the same optimization for this function
            if (hwnd == _last_hwnd_TextView) {
                textView = _last_TextView; // then, we don't need to re-save _last_hwnd_TextView and _last_TextView
            }
            else {
                if (_textviewdict.ContainsKey(hwnd)) {
                    textView = _textviewdict[hwnd];// It's an IVsTextView object
                    if (textView == null) return 0; // not found
                }
                else return 0;
                // save new "_last" ones
                _last_hwnd_TextView = hwnd;
                _last_TextView = textView;
            }

            int iBar = SB_VERT; // Scrollbar option we want to get, in this case Vertical
            int nMin, nLim, nPage, nPos; // vars to obtain: ignores values if NULL
            // A failed scroll query or a missing layer does not reject the line here. The point is
            // still requested below. Only a successful mapping outside the window, or
            // E_STRING_NOT_OPEN, returns 0 early.
            if (textView.GetScrollInfo(iBar, out nMin, out nLim, out nPage, out nPos) == 0) // otherwise E_INVALIDARG (pointer substituted is NULL) or isn't visible
            {
                IVsLayeredTextView lTextView = textView as IVsLayeredTextView;
                IVsTextLayer topLayer;
                if (lTextView != null && lTextView.GetTopmostLayer(out topLayer) == 0)
                {
                    int topOfVisibleRange = 0, topOfVisibleRangePos = 0, result = 0;
                    if ((result = topLayer.BaseLineIndexToLocal(ln, 0, 
                        out topOfVisibleRange, out topOfVisibleRangePos)) == E_STRING_NOT_OPEN)
                        return 0; // not a valid layer, let the client know this line is not in view
                    // if the line doesn't appear visible, don't do the LC, and notify the client
                    if (result == VSConstants.S_OK && (topOfVisibleRange < nPos || topOfVisibleRange > nPos + nPage)) return 0; 
                }
            }

            // The single-element buffer is reused on every call, so it is cleared first. Stale
            // coordinates from an earlier call are never read.
            _ptOut[0].x = _ptOut[0].y = 0;
            try 
            {
                if (textView.GetPointOfLineColumn(ln, col, _ptOut) == VSConstants.S_OK)
                {
                    x = _ptOut[0].x;
                    y = _ptOut[0].y;
                    return 1;
                }
            }
            catch { }
            return 0;
        }

        /// <summary>
        /// An unknown hwnd throws KeyNotFoundException, which the catch turns into the last good
        /// height. The height is never 0 unless the view itself reports 0. It starts at 15.
        /// </summary>
        int GetLH_Executer(int hwnd)
        {
            int out_line_height;
            try
            {
                IVsTextView textView = _textviewdict[hwnd];// It's an IVsTextView object

                if (textView.GetLineHeight(out out_line_height) != VSConstants.S_OK)
                {
                    out_line_height = iLastNonZeroLineHeight; // continue giving good answers
                }
                else
                {
                   iLastNonZeroLineHeight = out_line_height; // always optimistically
                }
            }
            catch
            {
                out_line_height = iLastNonZeroLineHeight;
            }
            return out_line_height;
        }

        /// <summary>
        /// Returns the horizontal scroll position, or 0 for an unknown hwnd or a failed query.
        /// </summary>
        int GetHScroll_Executer(int hwnd)
        {
            int out_pos;
            try
            {
                IVsTextView textView = _textviewdict[hwnd];// It's an IVsTextView object

                int iBar = SB_HORZ; // Scrollbar option we want to get, in this case Horizontal
                int nMin, nLim, nPage; // vars to obtain: ignores values if NULL
                if (textView.GetScrollInfo(iBar, out nMin, out nLim, out nPage, out out_pos) != 0) // E_INVALIDARG (pointer substituted is NULL) or isn't visible
                {
                    out_pos = 0;
                }
            }
            catch
            {
                out_pos = 0;
            }
            return out_pos;
        }
        
        /// <summary>
        /// Creates the callback delegates and hands them to the native helper library
        /// </summary>
        /// <returns>the result of the native helper initialization</returns>
        public int Initialize()
        {
            // The delegates are kept in fields so the garbage collector cannot collect them while
            // the native library still holds their function pointers.
            d_GetXYfromLC = new GetXYfromLCDelegate(this.GetXYfromLC_Executer);
            d_IsLnInView  = new IsLnInViewDelegate(this.IsLnInView_Executer);
            d_GetLH       = new GetLHDelegate(this.GetLH_Executer);
            d_GetHScroll  = new GetHScrollDelegate(this.GetHScroll_Executer);
            // Called once from the constructor. Callbacks can arrive as soon as this returns, so
            // the dictionary must already exist, and it does as a field initializer.
            return InitializeHelpers(
                                d_GetXYfromLC, 
                                d_IsLnInView, 
                                d_GetLH,
                                d_GetHScroll
                                );
        }

        /// <summary>
        /// Replaces any view already registered for hwnd, so there is at most one view per hwnd.
        /// </summary>
        public void RegisterTextView(IVsTextView textView, int hwnd) {
            if (_textviewdict.ContainsKey(hwnd)) {
                _textviewdict.Remove(hwnd);
            }
            _textviewdict.Add(hwnd, textView);
            // Keeps the lookup cache from returning a replaced view.
            if (hwnd == _last_hwnd_TextView) {
                _last_TextView = textView;
            }
        }
    }
}
