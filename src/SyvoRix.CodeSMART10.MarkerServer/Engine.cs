/*
 * Places and clears one kind of editor marker in Visual Studio text views for COM callers, and
 * remembers which documents have been processed by their full path. Init must run first: it maps
 * the caller's CsMarkerType to a MarkerKind and creates the document list that the other members
 * use. MarkA finds a text view, either the cached _activeVsTextView or one looked up from the
 * document through EnvDteToVsip, and passes the range to the marker spans controller service,
 * which is fetched lazily from the DTE. ClearMarkers removes this kind's markers from one view and
 * forgets that document, while ClearAllMarkers removes them everywhere and empties the list.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections.Generic;

using SyvoRix.CodeSMART10.VtenGoodies;
using SyvoRix.VS10X.Common;
using SyvoRix.VS10X.CS10Support;
using EnvDTE;
using EnvDTE80;
using Microsoft.VisualStudio.TextManager.Interop;
using System.Runtime.InteropServices.ComTypes;

namespace SyvoRix.CodeSMART10.MarkerServer
{
	public enum CsMarkerType
	{
		CsMarkerTypeFindAndReplace,
		CsMarkerTypeFindAndReplace2,
		CsMarkerTypeFindReferences,
		CsMarkerTypeCA_DeadCode,
		CsMarkerTypeCA_CodeComplexity,
		CsMarkerTypeCA_CodingStandards,
		CsMarkerTypeCA_PotentialProblems,
		CsMarkerTypeCA_SpeedOptimizations,
		CsMarkerTypeSpellingChecker,
		CsMarkerTypeReviewStrings,
		CsMarkerTypeAutoText,
		CsMarkerTypeFindBookmarks
	};

	/// <summary>
	/// The DispId values are the dispatch IDs that late-bound COM callers use, so renumbering them
	/// changes which method such a caller reaches.
	/// </summary>
	[Guid("832B401D-E7AA-4406-90D7-45AAC1D2B313")]
	public interface _Engine
	{
		[DispId(1)]
		void Init(DTE2 applicationObject, CsMarkerType markerType);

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

        [DispId(7)]
        void MarkA(TextDocument tdX, int iStartLine, int iStartCol, int iEndLine, int iEndCol, string sAdditionalTextDetails);
	}

    [ComVisible(true)]
    [Guid("4568ADB0-0917-4B7D-9EE0-5A27DD3602B7")]
    [ClassInterface(ClassInterfaceType.None)]
    public class Engine : _Engine
	{
		private MarkerKind _markerKind;
		/// <summary>
		/// Full paths of processed documents, matched by exact, case-sensitive string comparison.
		/// </summary>
		private List<string> _textDocuments;
		private EnvDteToVsip _envDteToVsip;
		private DTE2 _dte2;
		private MarkerSpansControllerService _markerSpansController;

        private IVsTextView _activeVsTextView = null;

        public void Init(DTE2 applicationObject, CsMarkerType markerType)
		{
			_dte2 = applicationObject;
			_envDteToVsip = EnvDteToVsip.Instance;
			// The five code-analysis types all share markerCodeAnalyzer, so clearing markers for
			// one of them also clears the others. A value that no case matches leaves _markerKind
			// unchanged.
			switch (markerType)
			{
				case CsMarkerType.CsMarkerTypeFindAndReplace:
					_markerKind = MarkerKind.markerExtFind1;
					break;
				case CsMarkerType.CsMarkerTypeFindAndReplace2:
					_markerKind = MarkerKind.markerExtFind2;
					break;
				case CsMarkerType.CsMarkerTypeFindReferences:
					_markerKind = MarkerKind.markerFindRefs;
					break;
				case CsMarkerType.CsMarkerTypeCA_DeadCode:
				case CsMarkerType.CsMarkerTypeCA_CodeComplexity:
				case CsMarkerType.CsMarkerTypeCA_CodingStandards:
				case CsMarkerType.CsMarkerTypeCA_PotentialProblems:
				case CsMarkerType.CsMarkerTypeCA_SpeedOptimizations:
					_markerKind = MarkerKind.markerCodeAnalyzer;
					break;
				case CsMarkerType.CsMarkerTypeSpellingChecker:
					_markerKind = MarkerKind.markerSpellingChecker;
					break;
				case CsMarkerType.CsMarkerTypeReviewStrings:
					_markerKind = MarkerKind.markerReviewStrings;
					break;
				case CsMarkerType.CsMarkerTypeAutoText:
					_markerKind = MarkerKind.markerAutoText;
					break;
                case CsMarkerType.CsMarkerTypeFindBookmarks:
                    _markerKind = MarkerKind.markerFindBookmarks;
				    break;
			}

			try
			{
				_textDocuments = new List<string>();

			}
			catch (Exception e)
			{
				Xout.LogExc("Exception at Engine construction", e);
			}
		}

		/// <summary>
		/// The service is looked up once and cached. If the DTE cast or the lookup fails, null is
		/// returned and the field stays null, so the next call tries again.
		/// </summary>
		private MarkerSpansControllerService _GetMarkerSpansControllerService()
		{
			if (_markerSpansController == null)
			{
				try
				{
                    IServiceProvider serviceProvider = null;

                    Microsoft.VisualStudio.OLE.Interop.IServiceProvider oleServProv = null;
                    // This explicit cast throws if the DTE object does not support the OLE service
                    // provider, and the catch below logs that failure.
                    oleServProv = (Microsoft.VisualStudio.OLE.Interop.IServiceProvider)_dte2;
                    if (oleServProv != null)
                    {
                        serviceProvider = new Microsoft.VisualStudio.Shell.ServiceProvider(oleServProv);
                        if (serviceProvider != null)
                        {
                            _markerSpansController = serviceProvider.GetService(typeof(SID_MarkerSpansControllerService)) as MarkerSpansControllerService;
                        }
                    }
					
				}
				catch (Exception e)
				{
                    Xout.LogExc("Problem in _GetMarkerSpansControllerService", e);
				}
			}
			return _markerSpansController;
		}
		
		public void Mark(TextDocument textDocument, int iStartLine, int iStartCol, int iEndLine, int iEndCol)
		{
            MarkA(textDocument, iStartLine, iStartCol, iEndLine, iEndCol, "");
		}

        /// <summary>
        /// Does nothing if the service is unavailable, the document is null, or no view can be
        /// found. Any exception from the lookup or from AddMarker is logged and swallowed.
        /// </summary>
        public void MarkA(TextDocument textDocument, int iStartLine, int iStartCol, int iEndLine, int iEndCol, string sAdditionalTooltipDetails)
        {
            if (_GetMarkerSpansControllerService() == null)
                return;

            if (textDocument == null)
                return;


            try
            {

                IVsTextView vsTextView = _activeVsTextView;

                if (vsTextView == null)
                {
                    vsTextView = _envDteToVsip.GetVsTextView(textDocument);
                }

                if (vsTextView == null)
                    return;

				_GetMarkerSpansControllerService().AddMarker(_markerKind, vsTextView, iStartLine, iStartCol, iEndLine, iEndCol);


            }
            catch (Exception e)
            {
                Xout.LogExc("Exception in MarkerServer.Engine.Mark", e);
            }
        }


        /// <summary>
        /// Checking first keeps each path in the list at most once.
        /// </summary>
        public void SetTextDocumentProcessed(TextDocument tdX)
        {
            if (!GetTextDocumentProcessed(tdX))
            {
                _textDocuments.Add(tdX.Parent.FullName);
            }
        }

        /// <summary>
        /// Returns false when the document's full name cannot be read, because that exception is
        /// swallowed and the name stays empty. Comparison is ordinal and case-sensitive, so
        /// "C:\a.cs" and "c:\a.cs" count as different documents.
        /// </summary>
        public bool GetTextDocumentProcessed(TextDocument tdX)
        {
            bool bFound = false;
            string fullName = string.Empty;
            try
            {
                fullName = tdX.Parent.FullName;
            }
            catch { }
            
            if (!String.IsNullOrEmpty(fullName))
            {
                foreach (string sf in _textDocuments)
                {
                    if (sf.Equals(fullName))
                    {
                        bFound = true;
                        break;
                    }
                }
            }
            return bFound;
        }

        private void UnsetTextDocumentProcessed(TextDocument tdX)
        {
            // Dropping the cached view here makes later calls look the view up again from their
            // own document.
            _activeVsTextView = null;

            if (GetTextDocumentProcessed(tdX))
            {
                _textDocuments.Remove(tdX.Parent.FullName);
            }
        }

        /// <summary>
        /// The document is forgotten even when no view is found, so a later
        /// GetTextDocumentProcessed call returns false for it.
        /// </summary>
        public void ClearMarkers(TextDocument textDocument)
        {
            if (_GetMarkerSpansControllerService() == null)
                return;

            IVsTextView vsTextView = _activeVsTextView;
            if (vsTextView == null)
            {
                vsTextView = _envDteToVsip.GetVsTextView(textDocument);
            }
            
            if(vsTextView != null)
            {
				_GetMarkerSpansControllerService().ClearMarkersOfAKind(_markerKind, vsTextView);
            }

            UnsetTextDocumentProcessed(textDocument);
        }

        public void ClearAllMarkers()
        {
            if (_GetMarkerSpansControllerService() == null)
                return;

			// Clears this marker kind in all views at once. The list is emptied only when the
			// service is available, because the early return above skips it.
			_GetMarkerSpansControllerService().ClearAllMarkersOfAKind(_markerKind);
            _textDocuments.Clear();
        }
    }
}
