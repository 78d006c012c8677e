/*
 * Per-view highlighter that colors or clears the current selection, or shows info.
 */
using SyvoRix.VS10X.Common;

namespace SyvoRix.VS10X.CodeMarker
{
  public interface ICodeMarkerAccessor
  {
    void HighlightSelection(HighlightColor color);
    void UnhighlightSelection();
    void ShowInfo();
  }
}
