/*
 * Contract that the package registers and its menu handlers call to color or clear the selection
 * in a view. It accepts either the COM IVsTextView or the editor's IWpfTextView, while ShowInfo
 * takes only the latter.
 */
using System.Runtime.InteropServices;
using SyvoRix.VS10X.Common;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.TextManager.Interop;

namespace SyvoRix.VS10X.CodeMarker
{
  [Guid("07884FE7-CAFD-491A-A478-26321B05F22D")]
  public interface IYellowMarkerService
  {
    void HighlightSelection(IVsTextView vstextView, HighlightColor color);
    void HighlightSelection(IWpfTextView textView, HighlightColor color);
    void UnhighlightSelection(IVsTextView vstextView);
    void UnhighlightSelection(IWpfTextView textView);
    void ShowInfo(IWpfTextView textView);
  }
}
