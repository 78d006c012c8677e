/*
 * Draws editor line markers of one category over ranges of open text documents in Visual Studio
 * and keeps track of them so they can be removed per document or all at once. Init must run first:
 * it creates the marker and document lists, gets the text manager and resolves the category's GUID
 * to a runtime marker type. Mark and MarkA take a text view, either the one cached by
 * SetTextDocumentObjectData or one looked up per call, then create a line marker whose
 * CsMarkerClient carries the tooltip text. Each successful marker is recorded in _markers. Client
 * events either drop one entry or clear every marker. A separate list of document full names
 * records which documents the caller flagged as processed.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections.Generic;
using EnvDTE; // COM automation model
using Microsoft.VisualStudio.OLE.Interop;   // IServiceProvider
using Microsoft.VisualStudio.Shell;         // ServiceProvider
using Microsoft.VisualStudio.TextManager.Interop;
using SyvoRix.CodeSMART2008_2K5.CvaServer;
using SyvoRix.CodeSMART2008_2K5.VsPackage;
using SyvoRix.CodeSMART2008_2K5.Globals;

namespace SyvoRix.CodeSMART2008_2K5.MarkerServer
{

  /// <summary>
  /// Marker categories; Init maps each one to a marker-type GUID, a tooltip text and whether the
  /// marker offers clearing.
  /// </summary>
  public enum CsMarkerType
  {
    CsMarkerTypeFindAndReplace,
    CsMarkerTypeFindReferences,
    CsMarkerTypeCA_DeadCode,
    CsMarkerTypeCA_CodeComplexity,
    CsMarkerTypeCA_CodingStandards,
    CsMarkerTypeCA_PotentialProblems,
    CsMarkerTypeCA_SpeedOptimizations,
    CsMarkerTypeSpellingChecker,
    CsMarkerTypeReviewStrings,
    CsMarkerTypeNamesTypes,
    CsMarkerTypeNamesMethods,
    CsMarkerTypeNamesNamespaces,
    CsMarkerTypeFindAndReplace2,
    CsMarkerTypeFindBookmarks,
    CsMarkerTypeAutoText,
  }

  /// <summary>
  /// GUIDs of marker types that must already be known to the text manager; Init resolves them to
  /// runtime type IDs with GetRegisteredMarkerTypeID.
  /// </summary>
  internal class Guids
  {
    internal const string sGuidMarkerFindAndReplace = "02C65383-C4B5-46b4-B763-B55AF154824E";
    internal const string sGuidMarkerFindAndReplace2 = "02B2EF39-54A9-418e-9706-394E371EBC06";
    internal const string sGuidMarkerFindReferences = "6F94C4B5-E284-4289-BB39-9738C49605EA";
    internal const string sGuidMarkerFindBookmarks = "191FDFFA-C62C-457e-A6D8-E533F5185B17";
    internal const string sGuidMarkerCA_DeadCode = "968FF510-9D72-4438-A9F5-29E2FD57A134";
    internal const string sGuidMarkerCA_CodeComplexity = "F5903FB4-CE56-4776-AD66-B99255F5206E";
    internal const string sGuidMarkerCA_CodingStandards = "B27091E3-ACBE-466b-B6E0-EA4414EEA84D";
    internal const string sGuidMarkerCA_PotentialProblems = "A04AABD2-B3F3-4381-9B1B-FBBD6A3B099F";
    internal const string sGuidMarkerCA_SpeedOptimizations = "D12AE913-E6ED-4eb5-A07C-8215E7DAF161";
    internal const string sGuidMarkerSpellingChecker = "2646A796-1C50-42fa-9A3F-A87AAC164670";
    internal const string sGuidMarkerReviewStrings = "96415CC2-1AB3-4ba8-AB0C-92982069347E";
    internal const string sGuidMarkerNamesTypes = "5BE000D1-49BE-4927-ADCA-C51CB056539B";
    internal const string sGuidMarkerNamesNamespaces = "2F2458A2-0143-43cc-BC92-2140B019A19A";
    internal const string sGuidMarkerNamesMethods = "36C90ECC-BF5B-46e8-8595-B23825E40B41";
    internal const string sGuidMarkerAutoText = "7611C7A9-C5FC-4b58-A44D-98AED068C985";
  };

  /// <summary>
  /// COM-visible class that exposes only the _Engine dispatch interface, because
  /// ClassInterfaceType.None generates no class interface.
  /// </summary>
  [ClassInterface(ClassInterfaceType.None)]
  [Guid("912A8B16-F854-39BD-978B-1C0A42F27B1D")]
  [ComVisible(true)]
  public class Engine: _Engine
  {
    private Microsoft.VisualStudio.OLE.Interop.IServiceProvider _oleServiceProvider = null;
    private System.IServiceProvider _sysServiceProvider = null;
    private IVsTextManager _vsTextManager = null;
    private DTE _dte = null;

    /// <summary>
    /// Describes one created marker. ClearMarkers matches the document by reference, and the stored
    /// client holds the marker needed to remove it.
    /// </summary>
    private class MarkerData
    {
      public TextDocument textDocument;
      public CsMarkerClient textMarkerClient;
      public int iStartLine;
      public int iStartCol;
      public int iEndLine;
      public int iEndCol;

      public MarkerData(TextDocument td, CsMarkerClient tmc, int isl, int isc, int iel, int iec)
      {
        textDocument = td;
        textMarkerClient = tmc;
        iStartLine = isl;
        iStartCol = isc;
        iEndLine = iel;
        iEndCol = iec;
      }
    }

    /// <summary>
    /// Markers created successfully and not yet invalidated or cleared; the list is null until Init
    /// runs.
    /// </summary>
    private List<MarkerData> _markers = null;    
    /// <summary>
    /// Full paths of documents flagged as processed, compared with case-sensitive string equality.
    /// </summary>
    private List<string> _textDocuments = null;
    private TextDocumentAssist _textDocumentAssist = null;
    private IVsTextView _activeVsTextView = null;
    /// <summary>
    /// A value of -1 means no marker type was resolved, so MarkA returns without doing anything.
    /// </summary>
    private int _registeredMarkerType = -1;
    /// <summary>
    /// Set to false for the names and auto-text categories; it is passed to every CsMarkerClient
    /// created afterwards.
    /// </summary>
    private bool _supportsClearing = true;
    private string _toolTipDescription = "";

    /// <summary>
    /// Errors are reported through Utils.ExceptionMessage and not rethrown. If the text manager
    /// cannot be obtained, the method returns with the lists created but the marker type still -1,
    /// so later marking does nothing.
    /// </summary>
    public void Init(DTE applicationObject, TextDocumentAssist textDocumentAssist, CsMarkerType csMarkerType)
    {
      try {
        _markers = new List<MarkerData>();
        _textDocuments = new List<string>();
        _dte = applicationObject;

        _oleServiceProvider = _dte as Microsoft.VisualStudio.OLE.Interop.IServiceProvider;
        // The DTE object is wrapped in a managed ServiceProvider so that GetService can be called
        // with a managed type.
        _sysServiceProvider = new ServiceProvider(_dte as Microsoft.VisualStudio.OLE.Interop.IServiceProvider);
        
        try {
          _vsTextManager = (IVsTextManager)_sysServiceProvider.GetService(typeof(SVsTextManager));
        }
        catch {
          return;
        }
        
        _textDocumentAssist = textDocumentAssist;

        int iRegisteredType;
        Guid markerGUID;

        // The names and auto-text cases set no tooltip description, which stays empty, and they
        // turn off clearing. The other cases keep clearing on and set a description.
        switch (csMarkerType) 
        {
          case CsMarkerType.CsMarkerTypeNamesMethods:
            markerGUID = new Guid(Guids.sGuidMarkerNamesMethods);
            _supportsClearing = false;
            break;

          case CsMarkerType.CsMarkerTypeNamesTypes:
            markerGUID = new Guid(Guids.sGuidMarkerNamesTypes);
            _supportsClearing = false;
            break;

          case CsMarkerType.CsMarkerTypeNamesNamespaces:
            markerGUID = new Guid(Guids.sGuidMarkerNamesNamespaces);
            _supportsClearing = false;
            break;

          case CsMarkerType.CsMarkerTypeFindAndReplace:
            markerGUID = new Guid(Guids.sGuidMarkerFindAndReplace);
            _toolTipDescription = "CodeSMART Find & Replace 1 Result";
            break;

          case CsMarkerType.CsMarkerTypeFindAndReplace2:
            markerGUID = new Guid(Guids.sGuidMarkerFindAndReplace2);
            _toolTipDescription = "CodeSMART Find & Replace 2 Result";
            break;

          case CsMarkerType.CsMarkerTypeFindReferences:
            markerGUID = new Guid(Guids.sGuidMarkerFindReferences);
            _toolTipDescription = "CodeSMART Find References Result";
            break;

          case CsMarkerType.CsMarkerTypeFindBookmarks:
            markerGUID = new Guid(Guids.sGuidMarkerFindBookmarks);
            _toolTipDescription = "CodeSMART Find Bookmarks Result";
            break;

          case CsMarkerType.CsMarkerTypeCA_DeadCode:
            markerGUID = new Guid(Guids.sGuidMarkerCA_DeadCode);
            _toolTipDescription = "CodeSMART Code Analyzer - Dead Code Result";
            break;

          case CsMarkerType.CsMarkerTypeCA_CodeComplexity:
            markerGUID = new Guid(Guids.sGuidMarkerCA_CodeComplexity);
            _toolTipDescription = "CodeSMART Code Analyzer - Code Complexity Result";
            break;

          case CsMarkerType.CsMarkerTypeCA_CodingStandards:
            markerGUID = new Guid(Guids.sGuidMarkerCA_CodingStandards);
            _toolTipDescription = "CodeSMART Code Analyzer - Coding Standards Result";
            break;

          case CsMarkerType.CsMarkerTypeCA_PotentialProblems:
            markerGUID = new Guid(Guids.sGuidMarkerCA_PotentialProblems);
            _toolTipDescription = "CodeSMART Code Analyzer - Potential Problems Result";
            break;

          case CsMarkerType.CsMarkerTypeCA_SpeedOptimizations:
            markerGUID = new Guid(Guids.sGuidMarkerCA_SpeedOptimizations);
            _toolTipDescription = "CodeSMART Code Analyzer - Code Optimization Result";
            break;

          case CsMarkerType.CsMarkerTypeSpellingChecker:
            markerGUID = new Guid(Guids.sGuidMarkerSpellingChecker);
            _toolTipDescription = "CodeSMART Spelling Checker Result";
            break;

          case CsMarkerType.CsMarkerTypeReviewStrings:
            markerGUID = new Guid(Guids.sGuidMarkerReviewStrings);
            _toolTipDescription = "CodeSMART Strings Review Result";
            break;

          case CsMarkerType.CsMarkerTypeAutoText:
            markerGUID = new Guid(Guids.sGuidMarkerAutoText);
            _supportsClearing = false;
            break;

          // Any unlisted value yields Guid.Empty, which skips the lookup and leaves marking
          // disabled.
          default:
            markerGUID = Guid.Empty;
            break;
        }

        if (markerGUID != Guid.Empty)
        {
          // If the lookup does not return S_OK, _registeredMarkerType stays -1.
          int iRetRMT = _vsTextManager.GetRegisteredMarkerTypeID(ref markerGUID, out iRegisteredType);
          if (iRetRMT == Microsoft.VisualStudio.VSConstants.S_OK)
          {
            _registeredMarkerType = iRegisteredType;
          }
        }

      }
      catch (Exception ex) {
        Utils.ExceptionMessage("Exception at Engine construction: " + ex.Message + Environment.NewLine + Environment.NewLine + ex.StackTrace);
      }
    }

    /// <summary>
    /// Caches the view of one document for a batch of marks. While the cache is set, MarkA uses it
    /// for every document it is given, so call ResetTextDocumentObjectData before marking a
    /// different document. If the lookup fails, the cache is cleared and MarkA falls back to a
    /// lookup on each call.
    /// </summary>
    public void SetTextDocumentObjectData(TextDocument textDocument)
    {
      try {
        _activeVsTextView = null;
        _activeVsTextView = _textDocumentAssist.GetTextView(textDocument);
      }
      catch {
        _activeVsTextView = null;
      }
    }

    public void ResetTextDocumentObjectData()
    {
      _activeVsTextView = null;
    }

    /// <summary>
    /// Same as MarkA with no extra tooltip details.
    /// </summary>
    public void Mark(TextDocument textDocument, int iStartLine, int iStartCol, int iEndLine, int iEndCol)
    {
      MarkA(textDocument, iStartLine, iStartCol, iEndLine, iEndCol, "");
    }

    /// <summary>
    /// The start and end positions are passed unchanged to IVsTextLines.CreateLineMarker, so they
    /// are in the buffer's line and column coordinates. A failed view lookup or a non-S_OK status
    /// silently skips the mark, while exceptions are reported.
    /// </summary>
    public void MarkA(TextDocument textDocument, int iStartLine, int iStartCol, int iEndLine, int iEndCol, string sAdditionalTooltipDetails)
    {
      if (_registeredMarkerType == -1)
        return;

      if (textDocument == null)
        return;

      try {
        IVsTextView vsTextView = _activeVsTextView;
        if (vsTextView == null)
          vsTextView = _textDocumentAssist.GetTextView(textDocument);

        if (vsTextView == null)
          return;

        IVsTextLines vsTextLines;
        int iRet = vsTextView.GetBuffer(out vsTextLines);
        if (iRet != Microsoft.VisualStudio.VSConstants.S_OK)
          return;


        // A one-element array receives the created marker through the interop out parameter.
        IVsTextLineMarker[] pTextLineMarker = { null };
        // A new client is created for each marker and carries the clearing flag, the category
        // description and the per-mark details for its tooltip.
        CsMarkerClient textMarkerClient = new CsMarkerClient(_supportsClearing, _toolTipDescription, sAdditionalTooltipDetails);
        int iRetStatus = vsTextLines.CreateLineMarker(_registeredMarkerType, iStartLine, iStartCol, iEndLine, iEndCol, textMarkerClient, pTextLineMarker);
        if (iRetStatus != Microsoft.VisualStudio.VSConstants.S_OK)
          return;

        // The client keeps the marker so the clear methods can later unadvise and invalidate it
        // through this reference.
        textMarkerClient.theMarker = pTextLineMarker[0];
        textMarkerClient.Invalidated += new InvalidatedEventHandler(MarkerClient_Invalidated);
        textMarkerClient.ExecCommand += new ExecCommandEventHandler(MarkerClient_ExecCommand);
        
        // The marker is recorded only after creation succeeded, so _markers never holds a client
        // without a marker.
        MarkerData markerData = new MarkerData(textDocument, textMarkerClient, iStartLine, iStartCol, iEndLine, iEndCol);
        _markers.Add(markerData);
      }
      catch (Exception ex) {
        Utils.ExceptionMessage("Exception in MarkerServer.Engine.Mark: " + ex.Message + Environment.NewLine + Environment.NewLine + ex.StackTrace);
      }
    }

    /// <summary>
    /// Adds the parent document's full name once; repeated calls do not create duplicates.
    /// </summary>
    public void SetTextDocumentProcessed(TextDocument tdX)
    {
      if (!GetTextDocumentProcessed(tdX))
        _textDocuments.Add(tdX.Parent.FullName);
    }

    public bool GetTextDocumentProcessed(TextDocument tdX)
    {
      bool bResult = false;
      string strTextDocumentName = tdX.Parent.FullName;

      foreach (string _text in _textDocuments)
        if (_text.Equals(strTextDocumentName))
        {
          bResult = true;
          break;
        }

      return bResult;
    }

    /// <summary>
    /// Also drops the cached view, so the next MarkA looks the view up again.
    /// </summary>
    private void UnsetTextDocumentProcessed(TextDocument tdX)
    {
      _activeVsTextView = null;
      if (GetTextDocumentProcessed(tdX))
        _textDocuments.Remove(tdX.Parent.FullName);
    }
    
    /// <summary>
    /// Removes the entry whose client raised the event. The loop breaks right after Remove because
    /// continuing to enumerate a modified List would throw.
    /// </summary>
    private void MarkerClient_Invalidated(Object sender, EventArgs e)
    {
      CsMarkerClient cmc = sender as CsMarkerClient;
      if (sender == null)
        return;

      if (_markers == null)
        return;

      foreach (MarkerData mrd in _markers)
      {
        if (mrd.textMarkerClient == cmc)
        {
          try {
            _markers.Remove(mrd);
            break;
          }
          catch (Exception) {
            break;
          }
        }
      }
    }

    /// <summary>
    /// Any marker command clears every marker of this engine, not only the one used, and keeps the
    /// processed-document list.
    /// </summary>
    private void MarkerClient_ExecCommand(Object sender, EventArgs e)
    {
      ClearAllMarkersHelper(false);
    }

    /// <summary>
    /// Matching entries are first copied to markersX and then removed, because removing from
    /// _markers inside its own foreach would throw. For example, with markers in documents A, B and
    /// A, clearing A removes two entries and leaves one.
    /// </summary>
    public void ClearMarkers(TextDocument textDocument)
    {
      if (_markers != null) {
        List<MarkerData> markersX = new List<MarkerData>();
        foreach (MarkerData mrd in _markers) {
          if (mrd.textDocument == textDocument)
            markersX.Add(mrd);
        }

        if (markersX.Count > 0) {
          foreach (MarkerData mrdy in markersX) {
            if (mrdy.textMarkerClient != null) {
              if (mrdy.textMarkerClient.theMarker != null) {
                // The client is detached before the marker is invalidated, and both references are
                // cleared so the entry holds no marker after removal.
                mrdy.textMarkerClient.theMarker.UnadviseClient();
                mrdy.textMarkerClient.theMarker.Invalidate();
                mrdy.textMarkerClient.theMarker = null;
              }

              mrdy.textMarkerClient = null;
            }

            _markers.Remove(mrdy);
          }

          markersX.Clear();
        }
      }

      // Runs even when no marker matched, so the document is always unflagged and the cached view
      // is dropped.
      UnsetTextDocumentProcessed(textDocument);
    }

    /// <summary>
    /// References are cleared inside the loop, but the list is emptied only once at the end, so the
    /// foreach never sees a modified collection.
    /// </summary>
    private void ClearAllMarkersHelper(bool alsoResetTextDocuments)
    {
      if (_markers != null) {
        foreach (MarkerData mrd in _markers) {
          if (mrd.textMarkerClient != null) {
            if (mrd.textMarkerClient.theMarker != null) {
              mrd.textMarkerClient.theMarker.UnadviseClient();
              mrd.textMarkerClient.theMarker.Invalidate();
              mrd.textMarkerClient.theMarker = null;
            }

            mrd.textMarkerClient = null;
          }
        }

        _markers.Clear();
      }

      if (alsoResetTextDocuments)
        _textDocuments.Clear();
    }

    /// <summary>
    /// Unlike the marker-command path, this also forgets which documents were flagged as processed.
    /// </summary>
    public void ClearAllMarkers()
    {
      ClearAllMarkersHelper(true);
    }
  }
}
