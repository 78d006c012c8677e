using System.ComponentModel.Composition;
using SyvoRix.VS10X.Common;
using Microsoft.VisualStudio.Text.Classification;
using Microsoft.VisualStudio.Text.Tagging;
using Microsoft.VisualStudio.Utilities;

namespace SyvoRix.VS10X.CS10Support
{
    /// <summary>
    /// Text marker tag drawn with the CS10AutoText format.
    /// </summary>
    public class AutoTextTag : TextMarkerTag
    {
        /// <summary>
        /// Must match the Name on AutoTextMarkerDefinition.
        /// </summary>
        public AutoTextTag() : base("CS10AutoText") { }
    }

    /// <summary>
    /// Text marker tag drawn with the CS10FindBookmarks format.
    /// </summary>
    public class FindBookmarksTag : TextMarkerTag
    {
        public FindBookmarksTag() : base("CS10FindBookmarks") { }
    }

    /// <summary>
    /// Text marker tag drawn with the CS10SuperCopyPaste format.
    /// </summary>
    public class SuperCopyPasteTag : TextMarkerTag
    {
        public SuperCopyPasteTag() : base("CS10SuperCopyPaste") { }
    }
}
