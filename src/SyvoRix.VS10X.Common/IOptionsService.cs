/*
 * Declares six read-write feature switches as a COM-visible interface with a fixed GUID;
 * OptionsService implements it.
 */
using System.Runtime.InteropServices;

namespace SyvoRix.VS10X.Common
{
    [ComVisible(true)]
    [Guid("E806A66F-E987-426B-BE60-D276A427CA66")]
    public interface IOptionsService
    {
        bool ClassNameHighlightEnabled { get; set; }
        bool MethodNameHighlightEnabled { get; set; }
        bool DefinitionLinesHighlightEnabled { get; set; }
        bool YellowMarkerEnabled { get; set; }
        bool SelectionPopupEnabled { get; set; }
        bool MethodBlockHighlightEnabled { get; set; }
    }
}
