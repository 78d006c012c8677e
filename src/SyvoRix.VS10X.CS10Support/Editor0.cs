using System.ComponentModel.Composition;
using SyvoRix.VS10X.Common;
using Microsoft.VisualStudio.Text.Tagging;
using Microsoft.VisualStudio.Utilities;
using Microsoft.VisualStudio.Text.Classification;

namespace SyvoRix.VS10X.CS10Support
{
    /// <summary>
    /// Text marker tag drawn with the CS10ExtFind1 format.
    /// </summary>
    public class ExtFind1Tag : TextMarkerTag
    {
        /// <summary>
        /// The string must equal the Name on the matching MarkerFormatDefinition, or the editor
        /// finds no format to draw with.
        /// </summary>
        public ExtFind1Tag() : base("CS10ExtFind1") { }
    }

    /// <summary>
    /// Text marker tag drawn with the CS10ExtFind2 format.
    /// </summary>
    public class ExtFind2Tag : TextMarkerTag
    {
        public ExtFind2Tag() : base("CS10ExtFind2") { }
    }

    /// <summary>
    /// Text marker tag drawn with the CS10FindRefs format.
    /// </summary>
    public class FindRefsTag : TextMarkerTag
    {
        public FindRefsTag() : base("CS10FindRefs") { }
    }

    /// <summary>
    /// Text marker tag drawn with the CS10CodeAnalyzer format.
    /// </summary>
    public class CodeAnalyzerTag : TextMarkerTag
    {
        public CodeAnalyzerTag() : base("CS10CodeAnalyzer") { }
    }

    /// <summary>
    /// Text marker tag drawn with the CS10SpellingChecker format.
    /// </summary>
    public class SpellingCheckerTag : TextMarkerTag
    {
        public SpellingCheckerTag() : base("CS10SpellingChecker") { }
    }

    /// <summary>
    /// Text marker tag drawn with the CS10ReviewStrings format.
    /// </summary>
    public class ReviewStringsTag : TextMarkerTag
    {
        public ReviewStringsTag() : base("CS10ReviewStrings") { }
    }
}
