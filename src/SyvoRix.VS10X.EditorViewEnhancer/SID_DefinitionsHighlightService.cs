using System.Runtime.InteropServices;

namespace SyvoRix.VS10X.EditorViewEnhancer
{
    /// <summary>
    /// Service id under which VS10xDefinitionsHighlightPackage proffers the
    /// DefinitionsHighlightService.
    /// </summary>
    [Guid("2F9C7D35-8A1E-4B6C-93D0-5E4A1B7C2F89")]
    public interface SID_DefinitionsHighlightService
    {
    }
}
