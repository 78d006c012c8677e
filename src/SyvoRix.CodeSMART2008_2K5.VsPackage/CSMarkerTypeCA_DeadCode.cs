/*
 * Describes the dead-code marker type to the Visual Studio editor in the same form as the other
 * marker types here. Each method writes fixed values into its out parameter, or into the first
 * slot of a caller's array, and returns S_OK, so the order of calls does not matter.
 */
using System;
using Microsoft.VisualStudio;
using Microsoft.VisualStudio.OLE.Interop;
using Microsoft.VisualStudio.TextManager.Interop;
using Microsoft.VisualStudio.Shell;

namespace SyvoRix.CodeSMART2008_2K5.VsPackage
{
    #region Marker type for code detected as dead code by the code analysis
    class CsMarkerTypeCA_DeadCode : IVsPackageDefinedTextMarkerType, IVsMergeableUIItem
    {
        #region IVsPackageDefinedTextMarkerType Members
        public int DrawGlyphWithColors(System.IntPtr hdc, RECT[] pRect, int iMarkerType, IVsTextMarkerColorSet pMarkerColors, uint dwGlyphDrawFlags, int iLineHeight)
        {
            return VSConstants.S_OK;
        }
        public int GetBehaviorFlags(out uint pdwFlags)
        {
            pdwFlags = 0;
            return VSConstants.S_OK;
        }
        /// <summary>
        /// Writes only element 0 of each array, so callers must pass arrays with at least one slot;
        /// dead code shows dark gray on light gray.
        /// </summary>
        public int GetDefaultColors(COLORINDEX[] piForeground, COLORINDEX[] piBackground)
        {
            // colors per attribute
            piForeground[0] = COLORINDEX.CI_DARKGRAY;
            piBackground[0] = COLORINDEX.CI_LIGHTGRAY;
            return VSConstants.S_OK;
        }
        public int GetDefaultFontFlags(out uint pdwFontFlags)
        {
            pdwFontFlags = 0;
            return VSConstants.S_OK;
        }
        public int GetDefaultLineStyle(COLORINDEX[] piLineColor, LINESTYLE[] piLineIndex)
        {
            // Sets only the line style, to none, and leaves piLineColor unwritten.
            piLineIndex[0] = LINESTYLE.LI_NONE;
            return VSConstants.S_OK;
        }
        public int GetPriorityIndex(out int piPriorityIndex)
        {
            piPriorityIndex = 300;
            return VSConstants.S_OK;
        }
        public int GetVisualStyle(out uint pdwVisualFlags)
        {
            // 18 matches the visual style flags of every other marker type in this document.
            pdwVisualFlags = 18;
            return VSConstants.S_OK;
        }
        #endregion
        #region IVsMergeableUIItem Members
        public int GetCanonicalName(out string pbstrNonLocalizeName)
        {
            // Canonical name, description and display name share one literal; keep them in step
            // when renaming.
            pbstrNonLocalizeName = "CS: CA Dead Code";
            return VSConstants.S_OK;
        }
        public int GetDescription(out string pbstrDesc)
        {
            pbstrDesc = "CS: CA Dead Code";
            return VSConstants.S_OK;
        }
        public int GetDisplayName(out string pbstrDisplayName)
        {
            pbstrDisplayName = "CS: CA Dead Code";
            return VSConstants.S_OK;
        }
        public int GetMergingPriority(out int piMergingPriority)
        {
            // 8193 is shared with the review-strings and spelling markers, while find-and-replace
            // uses 16385 and bookmarks and references use 8194.
            piMergingPriority = 8193;
            return VSConstants.S_OK;
        }
        #endregion
    }
    #endregion
}
