using System;
using System.Runtime.InteropServices;
using Microsoft.VisualStudio;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.OLE.Interop;
using Microsoft.VisualStudio.TextManager.Interop;

namespace SyvoRix.CodeSMART2008_2K5.VsPackage
{
    /// <summary>
    /// This must equal the registered sGuidServiceMarkerSpellingChecker.
    /// </summary>
    [Guid(Guids.sGuidServiceMarkerSpellingChecker)]
    class CsMarkerProviderSpellingChecker : IVsTextMarkerTypeProvider
    {
        /// <summary>
        /// Created lazily and then reused.
        /// </summary>
        CsMarkerTypeSpellingChecker _csTextMarkerType;

        /// <summary>
        /// Serves only guidMarkerSpellingChecker. Other GUIDs get null and -1.
        /// </summary>
        public int GetTextMarkerType(ref System.Guid pguidMarker, out Microsoft.VisualStudio.TextManager.Interop.IVsPackageDefinedTextMarkerType ppMarkerType)
        {
            if (pguidMarker == Guids.guidMarkerSpellingChecker)
            {
                // Every successful call returns the same instance.
                if (_csTextMarkerType == null) // we do not need to keep a pointer for the whole VS session - but just enough to be valid when VS calls us
                    _csTextMarkerType = new CsMarkerTypeSpellingChecker();
                ppMarkerType = _csTextMarkerType; // this returns a marker object to VS
                return VSConstants.S_OK;
            }
            ppMarkerType = null;
            // A negative HRESULT signals failure to the editor.
            return -1;
        }
    }

    /// <summary>
    ///		new marker type
    /// </summary>
    class CsMarkerTypeSpellingChecker : IVsPackageDefinedTextMarkerType, IVsMergeableUIItem
    {
        #region IVsPackageDefinedTextMarkerType Members

        public int DrawGlyphWithColors(System.IntPtr hdc, RECT[] pRect, int iMarkerType, IVsTextMarkerColorSet pMarkerColors, uint dwGlyphDrawFlags, int iLineHeight)
        {
            // notifies the client to draw the given marker type
            // we don't need this as we supply colors
            return VSConstants.S_OK;
        }

        public int GetBehaviorFlags(out uint pdwFlags)
        {
            // tells VS that it can navigate to this marker kind (marker navigation) and that this is custom kind (used in margins and lines)
            // if 0 - we cannot navigate to this marker or is the systems reserved marker
            pdwFlags = 0;
            return VSConstants.S_OK;
        }

        /// <summary>
        /// Only index 0 of each array is set, so arrays of at least one element are required.
        /// </summary>
        public int GetDefaultColors(COLORINDEX[] piForeground, COLORINDEX[] piBackground)
        {
            // colors for paint operation per char
            piForeground[0] = COLORINDEX.CI_DARKGREEN;
            piBackground[0] = COLORINDEX.CI_LIGHTGRAY;
            return VSConstants.S_OK;
        }

        public int GetDefaultFontFlags(out uint pdwFontFlags)
        {
            // Every other style passes 0 here. This one alone sets 1.
            pdwFontFlags = 1;
            return VSConstants.S_OK;
        }

        public int GetDefaultLineStyle(COLORINDEX[] piLineColor, LINESTYLE[] piLineIndex)
        {
            // specify off, underline, strikethru, solidbox, dashbox as well as color
            piLineIndex[0] = LINESTYLE.LI_NONE;
            return VSConstants.S_OK;
        }

        public int GetPriorityIndex(out int piPriorityIndex)
        {
            // >= MAX_ADORNMENT = 100 and <= 300 (i.e., CMS_BACK), else TM_R_BACK constant
            piPriorityIndex = 300;
            return VSConstants.S_OK;
        }

        public int GetVisualStyle(out uint pdwVisualFlags)
        {
            // how to draw things: margin or text or both / foreground, background, or both
            pdwVisualFlags = 18;
            return VSConstants.S_OK;
        }

        #endregion
        #region IVsMergeableUIItem Members

        public int GetCanonicalName(out string pbstrNonLocalizeName)
        {
            // Non-localized key. Keep it unchanged once users have customized the colours.
            pbstrNonLocalizeName = "CS: Spelling Checker Result";
            return VSConstants.S_OK;
        }

        public int GetDescription(out string pbstrDesc)
        {
            pbstrDesc = "CS: Spelling Checker Result";
            return VSConstants.S_OK;
        }

        public int GetDisplayName(out string pbstrDisplayName)
        {
            pbstrDisplayName = "CS: Spelling Checker Result";
            return VSConstants.S_OK;
        }

        public int GetMergingPriority(out int piMergingPriority)
        {
            // merge with non-active window and normal text for sorting purposes
            piMergingPriority = 8193;
            return VSConstants.S_OK;
        }

        #endregion
    }
}
