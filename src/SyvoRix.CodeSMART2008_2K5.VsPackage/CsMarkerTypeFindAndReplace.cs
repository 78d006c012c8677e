using System;
using System.Runtime.InteropServices;
using Microsoft.VisualStudio;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.OLE.Interop;
using Microsoft.VisualStudio.TextManager.Interop;

namespace SyvoRix.CodeSMART2008_2K5.VsPackage
{
    /// <summary>
    /// The editor asks for a marker type through this service GUID. It must match the constant
    /// registered for the package.
    /// </summary>
    [Guid(Guids.sGuidServiceMarkerFindAndReplace)]
    class CsMarkerProviderExtendeFind : IVsTextMarkerTypeProvider
    {
        /// <summary>
        /// Created on first request, then reused for every later request.
        /// </summary>
        CsMarkerTypeFindAndReplace _csTextMarkerType;

        /// <summary>
        /// Answers only for the find-and-replace 1 marker GUID. For any other GUID it returns null
        /// and -1, which is a failing HRESULT.
        /// </summary>
        public int GetTextMarkerType(ref System.Guid pguidMarker, out Microsoft.VisualStudio.TextManager.Interop.IVsPackageDefinedTextMarkerType ppMarkerType)
        {
            if (pguidMarker == Guids.guidMarkerFindAndReplace)
            {
                // The lazy check means repeated calls all hand back the same single instance.
                if (_csTextMarkerType == null) // we do not need to keep a pointer for the whole VS session - but just enough to be valid when VS calls us
                    _csTextMarkerType = new CsMarkerTypeFindAndReplace();
                ppMarkerType = _csTextMarkerType; // this returns a marker object to VS
                return VSConstants.S_OK;
            }
            ppMarkerType = null;
            // Any negative int counts as failure in COM, so the editor treats this as "not
            // provided".
            return -1;
        }
    }

    /// <summary>
    ///		new marker type
    /// </summary>
    class CsMarkerTypeFindAndReplace : IVsPackageDefinedTextMarkerType, IVsMergeableUIItem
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
        /// Only element 0 of each array is written, so the caller must supply at least one element.
        /// </summary>
        public int GetDefaultColors(COLORINDEX[] piForeground, COLORINDEX[] piBackground)
        {
            // colors for paint operation per char
            piForeground[0] = COLORINDEX.CI_BLACK;
            // Yellow keeps pass 1 apart from pass 2, which is shown on green.
            piBackground[0] = COLORINDEX.CI_YELLOW;
            return VSConstants.S_OK;
        }

        public int GetDefaultFontFlags(out uint pdwFontFlags)
        {
            // underline, bold, italic, etc.
            pdwFontFlags = 0;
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

        /// <summary>
        /// Name, description and display name are the same string. Only "1" separates them from the
        /// second pass.
        /// </summary>
        public int GetCanonicalName(out string pbstrNonLocalizeName)
        {
            // This non-localized key should stay fixed once users have customized its colours.
            pbstrNonLocalizeName = "CS: Find-and-Replace 1 Result";
            return VSConstants.S_OK;
        }

        public int GetDescription(out string pbstrDesc)
        {
            pbstrDesc = "CS: Find-and-Replace 1 Result";
            return VSConstants.S_OK;
        }

        public int GetDisplayName(out string pbstrDisplayName)
        {
            pbstrDisplayName = "CS: Find-and-Replace 1 Result";
            return VSConstants.S_OK;
        }

        public int GetMergingPriority(out int piMergingPriority)
        {
            // merge with non-active window and normal text for sorting purposes
            piMergingPriority = 16385;
            return VSConstants.S_OK;
        }

        #endregion
    }
}
