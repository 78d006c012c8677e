/*
 * Contract through which other components place and clear markers in editor views. Markers are
 * grouped by MarkerKind, so each feature can clear its own without touching the others, and
 * positions are given as line and column pairs.
 */
namespace SyvoRix.VS10X.CS10Support
{
	#region Using directives
	using Microsoft.VisualStudio.TextManager.Interop;
	#endregion

	/// <summary>
	/// Automating extension point 2 - used for underlining text
	/// </summary>
	[System.Runtime.InteropServices.GuidAttribute("8C395709-65E5-4C34-A340-EBEF5754B572")]
	public interface IMarkerSpansControllerService
	{
		void ClearMarkersOfAKind(MarkerKind markerKind, IVsTextView vstextView);
		void ClearAllMarkersOfAKind(MarkerKind markerKind);
		void ClearAllMarkers();
		void AddMarker(MarkerKind markerKind, IVsTextView vstextView, int iStartLine, int iStartCol, int iEndLine, int iEndCol); 
	}
}
