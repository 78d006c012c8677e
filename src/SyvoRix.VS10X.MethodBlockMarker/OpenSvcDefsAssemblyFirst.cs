/*
 * Declares the two contracts that link the package to the per-view highlighters. The package
 * registers an IMethodBlockHighlightService and its menu handlers call it with the active view.
 * The service then obtains an IMethodBlockMarkerAccessor for that view and calls it to mark or
 * unmark the current method.
 */
using System;
using Microsoft.VisualStudio.TextManager.Interop;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Shell;
using EnvDTE;
using EnvDTE80;
using VSLangProj;
using VSLangProj2;
using VSLangProj80;
using System.Runtime.InteropServices;
using SyvoRix.VS10X.Common;

namespace SyvoRix.VS10X.MethodBlockMarker
{
  /// <summary>
  /// The fixed GUID gives the interface a stable COM identity.
  /// </summary>
  [Guid("CAA207E6-0807-4272-8E8E-85BB8781ED83")]
  public interface IMethodBlockHighlightService
  {
    /// <summary>
    /// Each operation has an IVsTextView and an IWpfTextView overload.
    /// </summary>
    void HighlightCurrentMethod(IVsTextView vstextView, HighlightColor color);
    void HighlightCurrentMethod(IWpfTextView textView, HighlightColor color);
    void UnhighlightCurrentMethod(IVsTextView vstextView);
    void UnhighlightCurrentMethod(IWpfTextView textView);

  }

  /// <summary>
  /// Of these members, the service shown calls only MarkCurrentMethod and UnmarkCurrentMethod.
  /// </summary>
  public interface IMethodBlockMarkerAccessor
  {
    void MarkCurrentMethod(HighlightColor color);
    void MarkMethod(CodeElement2 ce, HighlightColor color);
    void MarkMethodTimed(CodeElement2 ce);
    void MarkMethodTimedSingleOne(CodeElement2 ce);
    void UnmarkCurrentMethod();
    void UnmarkMethod(CodeElement2 ce);
    void UnmarkMethod(CodeElement2 ce, HighlightColor color);
    void UnmarkMethodHistory(CodeElement2 ce);
    void UnmarkAllOfAKind(HighlightColor color);
  }
}
