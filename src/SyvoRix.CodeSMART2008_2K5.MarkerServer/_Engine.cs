/*
 * COM dispatch interface implemented by Engine, with fixed DispIds so late-bound callers can
 * invoke each operation by ID.
 */
using System;
using System.Runtime.InteropServices;
using EnvDTE;
using SyvoRix.CodeSMART2008_2K5.CvaServer;

namespace SyvoRix.CodeSMART2008_2K5.MarkerServer
{
  [Guid("D047528F-4638-3A34-A69B-95B201AF03AF")]
  public interface _Engine
  {
    [DispId(1)]
    void Init(EnvDTE.DTE applicationObject, TextDocumentAssist textDocumentAssist, CsMarkerType markerType);

    [DispId(2)]
    void Mark(TextDocument tdX, int iStartLine, int iStartCol, int iEndLine, int iEndCol);

    [DispId(3)]
    void ClearAllMarkers();

    [DispId(4)]
    void ClearMarkers(TextDocument tdX);

    [DispId(5)]
    void SetTextDocumentProcessed(TextDocument tdX);

    [DispId(6)]
    bool GetTextDocumentProcessed(TextDocument tdX);

    /// <summary>
    /// MarkA adds extra tooltip details to what Mark does; Mark passes an empty string.
    /// </summary>
    [DispId(7)]
    void MarkA(TextDocument tdX, int iStartLine, int iStartCol, int iEndLine, int iEndCol, string sAdditionalTextDetails);

    [DispId(8)]
    void SetTextDocumentObjectData(TextDocument textDocument);

    [DispId(9)]
    void ResetTextDocumentObjectData();
  }
}
