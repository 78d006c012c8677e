/*
 * Supplies Visual Studio with the look of several editor text-marker types, plus a client object
 * that answers marker callbacks. Each provider class compares the requested GUID with one value
 * from Guids, builds its matching marker-type object on the first match and hands back that same
 * object afterwards; any other GUID gets a null type and a negative HRESULT. The marker-type
 * classes answer every query with fixed values: colors, font flags, line style, priorities,
 * visual-style flags and one name string used as canonical name, display name and description.
 * CsMarkerClient keeps per-marker settings and tip text, builds tooltip and context-menu text from
 * them, and turns the editor's command and invalidation callbacks into .NET events.
 */
using System;
using System.Runtime.InteropServices;
using Microsoft.VisualStudio;
using Microsoft.VisualStudio.OLE.Interop;
using Microsoft.VisualStudio.TextManager.Interop;

namespace SyvoRix.CodeSMART2008_2K5.VsPackage
{
	// Marker provider for our tagger
	[Guid("2CB13472-F38D-4105-AC1F-D169FCBF1DC3")]
		internal class CsMarkerProviderAutoText : IVsTextMarkerTypeProvider
	{
		/// <summary>
		/// Cached marker type; stays null until the first request for guidMarkerAutoText, then is
		/// kept for the life of this provider.
		/// </summary>
		private CsMarkerTypeAutoText _csTextMarkerType;
		/// <summary>
		/// Example: the first call with guidMarkerAutoText creates a CsMarkerTypeAutoText and
		/// returns S_OK, a second call with the same GUID returns that same instance, and any other
		/// GUID returns null with -1.
		/// </summary>
		public int GetTextMarkerType(ref Guid pguidMarker, out IVsPackageDefinedTextMarkerType ppMarkerType)
		{
			// Guid equality compares values, so a caller's own copy of the GUID matches as well as
			// the shared field.
			if (pguidMarker == Guids.guidMarkerAutoText)
			{
				// Lazy creation means no marker-type object exists until the editor asks for one.
				if (_csTextMarkerType == null)
					_csTextMarkerType = new CsMarkerTypeAutoText();
				ppMarkerType = _csTextMarkerType;
				return VSConstants.S_OK;
			}
			// An out parameter must be set on every path, so the failure path assigns null before
			// returning.
			ppMarkerType = null;
			// A negative return is a failing HRESULT under COM rules, so callers see this GUID as
			// unsupported.
			return -1;
		}
	}

	// Component that provides the TextMarkerType with our glyph color
	internal class CsMarkerTypeAutoText : IVsPackageDefinedTextMarkerType, IVsMergeableUIItem
	{
		/// <summary>
		/// Draws nothing on the device context and still reports success, so no custom glyph is
		/// painted for this type.
		/// </summary>
		public int DrawGlyphWithColors(IntPtr hdc, RECT[] pRect, int iMarkerType, IVsTextMarkerColorSet pMarkerColors, uint dwGlyphDrawFlags, int iLineHeight)
		{
			return VSConstants.S_OK;
		}

		/// <summary>
		/// Zero means none of the behavior flags are set.
		/// </summary>
		public int GetBehaviorFlags(out uint pdwFlags)
		{
			pdwFlags = 0;
			return VSConstants.S_OK;
		}

		/// <summary>
		/// Only element 0 of each array is written, so the caller must pass non-null arrays with at
		/// least one slot or an exception is thrown; the result is white text on dark gray.
		/// </summary>
		public int GetDefaultColors(COLORINDEX[] piForeground, COLORINDEX[] piBackground)
		{
			piForeground[0] = COLORINDEX.CI_WHITE;
			piBackground[0] = COLORINDEX.CI_DARKGRAY;
			return VSConstants.S_OK;
		}

		public int GetDefaultFontFlags(out uint pdwFontFlags)
		{
			pdwFontFlags = 0;
			return VSConstants.S_OK;
		}

		/// <summary>
		/// Only the line style is written; piLineColor is left as the caller passed it, so with
		/// LI_NONE no line color is needed.
		/// </summary>
		public int GetDefaultLineStyle(COLORINDEX[] piLineColor, LINESTYLE[] piLineIndex)
		{
			piLineIndex[0] = LINESTYLE.LI_NONE;
			return VSConstants.S_OK;
		}

		/// <summary>
		/// 300 is shared by this type and the CA types below, while the three Names types report
		/// 200.
		/// </summary>
		public int GetPriorityIndex(out int piPriorityIndex)
		{
			piPriorityIndex = 300;
			return VSConstants.S_OK;
		}

		/// <summary>
		/// The Names types also report 2; the CA types report 18, which is 16 + 2, the same bit
		/// plus one more.
		/// </summary>
		public int GetVisualStyle(out uint pdwVisualFlags)
		{
			pdwVisualFlags = 2;
			return VSConstants.S_OK;
		}

		/// <summary>
		/// The same literal is repeated in GetDescription and GetDisplayName; changing the name
		/// here leaves the other two unchanged.
		/// </summary>
		public int GetCanonicalName(out string pbstrNonLocalizeName)
		{
			pbstrNonLocalizeName = "CS: AutoText Item";
			return VSConstants.S_OK;
		}

		public int GetDescription(out string pbstrDesc)
		{
			pbstrDesc = "CS: AutoText Item";
			return VSConstants.S_OK;
		}

		public int GetDisplayName(out string pbstrDisplayName)
		{
			pbstrDisplayName = "CS: AutoText Item";
			return VSConstants.S_OK;
		}

		/// <summary>
		/// 16400 is higher than the 8193 of the CA types and the 8192 of the Names types.
		/// </summary>
		public int GetMergingPriority(out int piMergingPriority)
		{
			piMergingPriority = 16400;
			return VSConstants.S_OK;
		}
	}

	// Marker provider for our tagger
	[Guid("851AAD92-9BE1-42e1-9202-9FBFA0E93608")]
		internal class CsMarkerProviderCA_CodeComplexity : IVsTextMarkerTypeProvider
	{
		/// <summary>
		/// Cache for this provider's single marker type, created on the first
		/// guidMarkerCA_CodeComplexity request.
		/// </summary>
		private CsMarkerTypeCA_CodeComplexity _csTextMarkerType;
		public int GetTextMarkerType(ref Guid pguidMarker, out IVsPackageDefinedTextMarkerType ppMarkerType)
		{
			// Only this one GUID is answered; the provider keeps no list of other types.
			if (pguidMarker == Guids.guidMarkerCA_CodeComplexity)
			{
				if (_csTextMarkerType == null)
					_csTextMarkerType = new CsMarkerTypeCA_CodeComplexity();
				ppMarkerType = _csTextMarkerType;
				return VSConstants.S_OK;
			}
			// Failure path: null type with a negative HRESULT, the same as every other provider
			// here.
			ppMarkerType = null;
			return -1;
		}
	}

	// Component that provides the TextMarkerType with our glyph color
	internal class CsMarkerTypeCA_CodeComplexity : IVsPackageDefinedTextMarkerType, IVsMergeableUIItem
	{
		public int DrawGlyphWithColors(IntPtr hdc, RECT[] pRect, int iMarkerType, IVsTextMarkerColorSet pMarkerColors, uint dwGlyphDrawFlags, int iLineHeight)
		{
			return VSConstants.S_OK;
		}

		public int GetBehaviorFlags(out uint pdwFlags)
		{
			pdwFlags = 0;
			return VSConstants.S_OK;
		}

		public int GetDefaultColors(COLORINDEX[] piForeground, COLORINDEX[] piBackground)
		{
			// Cyan on dark gray; the dark-gray background is shared with the other CA types and
			// AutoText, and the foreground sets this one apart.
			piForeground[0] = COLORINDEX.CI_CYAN;
			piBackground[0] = COLORINDEX.CI_DARKGRAY;
			return VSConstants.S_OK;
		}

		public int GetDefaultFontFlags(out uint pdwFontFlags)
		{
			pdwFontFlags = 0;
			return VSConstants.S_OK;
		}

		/// <summary>
		/// piLineColor is not touched; callers must still pass a piLineIndex array with at least
		/// one element.
		/// </summary>
		public int GetDefaultLineStyle(COLORINDEX[] piLineColor, LINESTYLE[] piLineIndex)
		{
			piLineIndex[0] = LINESTYLE.LI_NONE;
			return VSConstants.S_OK;
		}

		public int GetPriorityIndex(out int piPriorityIndex)
		{
			piPriorityIndex = 300;

			return VSConstants.S_OK;
		}

		public int GetVisualStyle(out uint pdwVisualFlags)
		{
			// 18 is the value shared by all CA types in this file, unlike the 2 of AutoText and
			// the Names types.
			pdwVisualFlags = 18;

			return VSConstants.S_OK;
		}

		public int GetCanonicalName(out string pbstrNonLocalizeName)
		{
			pbstrNonLocalizeName = "CS: CA Too Complex Code";
			return VSConstants.S_OK;
		}

		public int GetDescription(out string pbstrDesc)
		{
			pbstrDesc = "CS: CA Too Complex Code";
			return VSConstants.S_OK;
		}

		public int GetDisplayName(out string pbstrDisplayName)
		{
			pbstrDisplayName = "CS: CA Too Complex Code";
			return VSConstants.S_OK;
		}

		public int GetMergingPriority(out int piMergingPriority)
		{
			// 8193 is one above the Names types' 8192 and far below AutoText's 16400.
			piMergingPriority = 8193;
			return VSConstants.S_OK;
		}
	}

	// Marker provider for our tagger
	[Guid("BAE477B9-0A30-4c69-86A7-0FBDE928F018")]
		internal class CsMarkerProviderCA_CodingStandards : IVsTextMarkerTypeProvider
	{
		/// <summary>
		/// Cache created on the first guidMarkerCA_CodingStandards request and reused after that.
		/// </summary>
		private CsMarkerTypeCA_CodingStandards _csTextMarkerType;
		public int GetTextMarkerType(ref Guid pguidMarker, out IVsPackageDefinedTextMarkerType ppMarkerType)
		{
			// Any GUID other than guidMarkerCA_CodingStandards falls through to the failure path
			// below.
			if (pguidMarker == Guids.guidMarkerCA_CodingStandards)
			{
				if (_csTextMarkerType == null)
					_csTextMarkerType = new CsMarkerTypeCA_CodingStandards();
				ppMarkerType = _csTextMarkerType;
				return VSConstants.S_OK;
			}
			ppMarkerType = null;
			return -1;
		}
	}

	// Component that provides the TextMarkerType with our glyph color
	internal class CsMarkerTypeCA_CodingStandards : IVsPackageDefinedTextMarkerType, IVsMergeableUIItem
	{
		public int DrawGlyphWithColors(IntPtr hdc, RECT[] pRect, int iMarkerType, IVsTextMarkerColorSet pMarkerColors, uint dwGlyphDrawFlags, int iLineHeight)
		{
			return VSConstants.S_OK;
		}

		public int GetBehaviorFlags(out uint pdwFlags)
		{
			pdwFlags = 0;
			return VSConstants.S_OK;
		}

		public int GetDefaultColors(COLORINDEX[] piForeground, COLORINDEX[] piBackground)
		{
			// White on dark gray, the same pair as AutoText, so the name string and the
			// visual-style value are what tell these two types apart.
			piForeground[0] = COLORINDEX.CI_WHITE;
			piBackground[0] = COLORINDEX.CI_DARKGRAY;
			return VSConstants.S_OK;
		}

		public int GetDefaultFontFlags(out uint pdwFontFlags)
		{
			pdwFontFlags = 0;
			return VSConstants.S_OK;
		}

		public int GetDefaultLineStyle(COLORINDEX[] piLineColor, LINESTYLE[] piLineIndex)
		{
			piLineIndex[0] = LINESTYLE.LI_NONE;
			return VSConstants.S_OK;
		}

		public int GetPriorityIndex(out int piPriorityIndex)
		{
			piPriorityIndex = 300;
			return VSConstants.S_OK;
		}

		public int GetVisualStyle(out uint pdwVisualFlags)
		{
			// Same 18 as the other CA types.
			pdwVisualFlags = 18;
			return VSConstants.S_OK;
		}

		public int GetCanonicalName(out string pbstrNonLocalizeName)
		{
			// The canonical, description and display names all use this one string.
			pbstrNonLocalizeName = "CS: CA Standards Problem";
			return VSConstants.S_OK;
		}

		public int GetDescription(out string pbstrDesc)
		{
			pbstrDesc = "CS: CA Standards Problem";
			return VSConstants.S_OK;
		}

		public int GetDisplayName(out string pbstrDisplayName)
		{
			pbstrDisplayName = "CS: CA Standards Problem";
			return VSConstants.S_OK;
		}

		public int GetMergingPriority(out int piMergingPriority)
		{
			// Same merging priority as the other CA types.
			piMergingPriority = 8193;
			return VSConstants.S_OK;
		}
	}

	// Marker provider for our tagger
	[Guid("AD9ACDF5-20C7-42f7-9FDA-5EBEFD4B8B56")]
		internal class CsMarkerProviderCA_PotentialProblems : IVsTextMarkerTypeProvider
	{
		/// <summary>
		/// Cache created on the first guidMarkerCA_PotentialProblems request and reused after that.
		/// </summary>
		private CsMarkerTypeCA_PotentialProblems _csTextMarkerType;
		public int GetTextMarkerType(ref Guid pguidMarker, out IVsPackageDefinedTextMarkerType ppMarkerType)
		{
			// The GUID check is the only gate; the new type's constructor takes no arguments.
			if (pguidMarker == Guids.guidMarkerCA_PotentialProblems)
			{
				if (_csTextMarkerType == null)
					_csTextMarkerType = new CsMarkerTypeCA_PotentialProblems();
				ppMarkerType = _csTextMarkerType;
				return VSConstants.S_OK;
			}
			ppMarkerType = null;
			return -1;
		}
	}

	/// <summary>
	/// Gives the editor fixed colors, flags, priorities and names for the potential-problem marker,
	/// with every method returning S_OK.
	/// </summary>
	internal class CsMarkerTypeCA_PotentialProblems : IVsPackageDefinedTextMarkerType, IVsMergeableUIItem
	{

		/// <summary>
		/// No drawing is done here; success is returned without touching hdc or pRect.
		/// </summary>
		public int DrawGlyphWithColors(IntPtr hdc, RECT[] pRect, int iMarkerType, IVsTextMarkerColorSet pMarkerColors, uint dwGlyphDrawFlags, int iLineHeight)
		{
			return VSConstants.S_OK;
		}

		public int GetBehaviorFlags(out uint pdwFlags)
		{
			pdwFlags = 0;
			return VSConstants.S_OK;
		}

		public int GetDefaultColors(COLORINDEX[] piForeground, COLORINDEX[] piBackground)
		{
			// Green on dark gray; the foreground matches the Names types, but their background is
			// black.
			piForeground[0] = COLORINDEX.CI_GREEN;
			piBackground[0] = COLORINDEX.CI_DARKGRAY;
			return VSConstants.S_OK;
		}

		public int GetDefaultFontFlags(out uint pdwFontFlags)
		{
			pdwFontFlags = 0;
			return VSConstants.S_OK;
		}

		public int GetDefaultLineStyle(COLORINDEX[] piLineColor, LINESTYLE[] piLineIndex)
		{
			piLineIndex[0] = LINESTYLE.LI_NONE;
			return VSConstants.S_OK;
		}

		/// <summary>
		/// 300, the same as the other CA types and AutoText.
		/// </summary>
		public int GetPriorityIndex(out int piPriorityIndex)
		{
			piPriorityIndex = 300;

			return VSConstants.S_OK;
		}

		public int GetVisualStyle(out uint pdwVisualFlags)
		{
			// 18, as for the other CA types.
			pdwVisualFlags = 18;

			return VSConstants.S_OK;
		}

		public int GetCanonicalName(out string pbstrNonLocalizeName)
		{
			// This string is returned for the canonical, description and display names alike.
			pbstrNonLocalizeName = "CS: CA Potential Problem";
			return VSConstants.S_OK;
		}

		public int GetDescription(out string pbstrDesc)
		{
			pbstrDesc = "CS: CA Potential Problem";
			return VSConstants.S_OK;
		}

		public int GetDisplayName(out string pbstrDisplayName)
		{
			pbstrDisplayName = "CS: CA Potential Problem";
			return VSConstants.S_OK;
		}

		public int GetMergingPriority(out int piMergingPriority)
		{
			// 8193, shared with the other CA types.
			piMergingPriority = 8193;
			return VSConstants.S_OK;
		}
	}

	// Marker provider for our tagger
	[Guid("9B043C72-5159-4f7a-9337-D3B4933A826F")]
		internal class CsMarkerProviderCA_SpeedOptimizations : IVsTextMarkerTypeProvider
	{
		/// <summary>
		/// Cache created on the first guidMarkerCA_SpeedOptimizations request and reused after
		/// that.
		/// </summary>
		private CsMarkerTypeCA_SpeedOptimizations _csTextMarkerType;
		public int GetTextMarkerType(ref Guid pguidMarker, out IVsPackageDefinedTextMarkerType ppMarkerType)
		{
			// The GUID comparison decides between returning the cached type and the
			// null-plus-failure path.
			if (pguidMarker == Guids.guidMarkerCA_SpeedOptimizations)
			{
				if (_csTextMarkerType == null)
					_csTextMarkerType = new CsMarkerTypeCA_SpeedOptimizations();
				ppMarkerType = _csTextMarkerType;
				return VSConstants.S_OK;
			}
			ppMarkerType = null;
			return -1;
		}
	}

	// Component that provides the TextMarkerType with our glyph color
	internal class CsMarkerTypeCA_SpeedOptimizations : IVsPackageDefinedTextMarkerType, IVsMergeableUIItem
	{
		public int DrawGlyphWithColors(IntPtr hdc, RECT[] pRect, int iMarkerType, IVsTextMarkerColorSet pMarkerColors, uint dwGlyphDrawFlags, int iLineHeight)
		{
			return VSConstants.S_OK;
		}

		public int GetBehaviorFlags(out uint pdwFlags)
		{
			pdwFlags = 0;
			return VSConstants.S_OK;
		}

		public int GetDefaultColors(COLORINDEX[] piForeground, COLORINDEX[] piBackground)
		{
			// Brown on dark gray; no other type here uses a brown foreground.
			piForeground[0] = COLORINDEX.CI_BROWN;
			piBackground[0] = COLORINDEX.CI_DARKGRAY;
			return VSConstants.S_OK;
		}

		public int GetDefaultFontFlags(out uint pdwFontFlags)
		{
			pdwFontFlags = 0;
			return VSConstants.S_OK;
		}

		public int GetDefaultLineStyle(COLORINDEX[] piLineColor, LINESTYLE[] piLineIndex)
		{
			// Line style only; the line-color array is not read or written.
			piLineIndex[0] = LINESTYLE.LI_NONE;
			return VSConstants.S_OK;
		}

		public int GetPriorityIndex(out int piPriorityIndex)
		{
			piPriorityIndex = 300;
			return VSConstants.S_OK;
		}

		public int GetVisualStyle(out uint pdwVisualFlags)
		{
			// 18, as for the other CA types.
			pdwVisualFlags = 18;
			return VSConstants.S_OK;
		}

		public int GetCanonicalName(out string pbstrNonLocalizeName)
		{
			// All three name methods of this class return this same literal.
			pbstrNonLocalizeName = "CS: CA Code Optimization";
			return VSConstants.S_OK;
		}

		public int GetDescription(out string pbstrDesc)
		{
			pbstrDesc = "CS: CA Code Optimization";
			return VSConstants.S_OK;
		}

		public int GetDisplayName(out string pbstrDisplayName)
		{
			pbstrDisplayName = "CS: CA Code Optimization";
			return VSConstants.S_OK;
		}

		public int GetMergingPriority(out int piMergingPriority)
		{
			// 8193, shared with the other CA types.
			piMergingPriority = 8193;
			return VSConstants.S_OK;
		}
	}

	// Marker provider for our tagger
	[Guid("3E6813F5-AEFC-4365-A68D-39F313AA5FC5")]
		internal class CsMarkerProviderNamesMethods : IVsTextMarkerTypeProvider
	{
		/// <summary>
		/// Cache created on the first guidMarkerNamesMethods request and reused after that.
		/// </summary>
		private CsMarkerTypeNamesMethods _csTextMarkerType;
		public int GetTextMarkerType(ref Guid pguidMarker, out IVsPackageDefinedTextMarkerType ppMarkerType)
		{
			// Requests for any other GUID get a null type and -1.
			if (pguidMarker == Guids.guidMarkerNamesMethods)
			{
				if (_csTextMarkerType == null)
					_csTextMarkerType = new CsMarkerTypeNamesMethods();
				ppMarkerType = _csTextMarkerType;
				return VSConstants.S_OK;
			}
			ppMarkerType = null;
			return -1;
		}
	}

	// Component that provides the TextMarkerType with our glyph color
	internal class CsMarkerTypeNamesMethods : IVsPackageDefinedTextMarkerType, IVsMergeableUIItem
	{
		public int DrawGlyphWithColors(IntPtr hdc, RECT[] pRect, int iMarkerType, IVsTextMarkerColorSet pMarkerColors, uint dwGlyphDrawFlags, int iLineHeight)
		{
			return VSConstants.S_OK;
		}

		public int GetBehaviorFlags(out uint pdwFlags)
		{
			pdwFlags = 0;
			return VSConstants.S_OK;
		}

		public int GetDefaultColors(COLORINDEX[] piForeground, COLORINDEX[] piBackground)
		{
			// Green on black, the same colors as the other two Names types.
			piForeground[0] = COLORINDEX.CI_GREEN;
			piBackground[0] = COLORINDEX.CI_BLACK;
			return VSConstants.S_OK;
		}

		/// <summary>
		/// Zero font flags: unlike the namespace and type Names markers, this one is not bold.
		/// </summary>
		public int GetDefaultFontFlags(out uint pdwFontFlags)
		{
			pdwFontFlags = 0;
			return VSConstants.S_OK;
		}

		public int GetDefaultLineStyle(COLORINDEX[] piLineColor, LINESTYLE[] piLineIndex)
		{
			piLineIndex[0] = LINESTYLE.LI_NONE;
			return VSConstants.S_OK;
		}

		public int GetPriorityIndex(out int piPriorityIndex)
		{
			// 200, lower than the 300 used by AutoText and the CA types.
			piPriorityIndex = 200;
			return VSConstants.S_OK;
		}

		public int GetVisualStyle(out uint pdwVisualFlags)
		{
			// 2, the same as AutoText and the other Names types.
			pdwVisualFlags = 2;
			return VSConstants.S_OK;
		}

		public int GetCanonicalName(out string pbstrNonLocalizeName)
		{
			pbstrNonLocalizeName = "CS: Names (Methods)";
			return VSConstants.S_OK;
		}

		public int GetDescription(out string pbstrDesc)
		{
			pbstrDesc = "CS: Names (Methods)";
			return VSConstants.S_OK;
		}

		public int GetDisplayName(out string pbstrDisplayName)
		{
			pbstrDisplayName = "CS: Names (Methods)";
			return VSConstants.S_OK;
		}

		public int GetMergingPriority(out int piMergingPriority)
		{
			// 8192, shared by all three Names types and the lowest merging priority in this file.
			piMergingPriority = 8192;
			return VSConstants.S_OK;
		}
	}

	// Marker provider for our tagger
	[Guid("909D8BD0-B4BC-4e43-9009-2EF047267F67")]
		internal class CsMarkerProviderNamesNamespaces : IVsTextMarkerTypeProvider
	{
		/// <summary>
		/// Cache created on the first guidMarkerNamesNamespaces request and reused after that.
		/// </summary>
		private CsMarkerTypeNamesNamespaces _csTextMarkerType;
		public int GetTextMarkerType(ref Guid pguidMarker, out IVsPackageDefinedTextMarkerType ppMarkerType)
		{
			// Only guidMarkerNamesNamespaces is answered by this provider.
			if (pguidMarker == Guids.guidMarkerNamesNamespaces)
			{
				if (_csTextMarkerType == null)
					_csTextMarkerType = new CsMarkerTypeNamesNamespaces();
				ppMarkerType = _csTextMarkerType;
				return VSConstants.S_OK;
			}
			ppMarkerType = null;
			return -1;
		}
	}

	// Component that provides the TextMarkerType with our glyph color
	internal class CsMarkerTypeNamesNamespaces : IVsPackageDefinedTextMarkerType, IVsMergeableUIItem
	{
		public int DrawGlyphWithColors(IntPtr hdc, RECT[] pRect, int iMarkerType, IVsTextMarkerColorSet pMarkerColors, uint dwGlyphDrawFlags, int iLineHeight)
		{
			return VSConstants.S_OK;
		}

		public int GetBehaviorFlags(out uint pdwFlags)
		{
			pdwFlags = 0;
			return VSConstants.S_OK;
		}

		public int GetDefaultColors(COLORINDEX[] piForeground, COLORINDEX[] piBackground)
		{
			// Green on black, the same as the other Names types.
			piForeground[0] = COLORINDEX.CI_GREEN;
			piBackground[0] = COLORINDEX.CI_BLACK;
			return VSConstants.S_OK;
		}

		public int GetDefaultFontFlags(out uint pdwFontFlags)
		{
			// FF_BOLD is the only font flag set; the enum value is cast because the out parameter
			// is a uint.
			pdwFontFlags = (uint) FONTFLAGS.FF_BOLD;
			return VSConstants.S_OK;
		}

		public int GetDefaultLineStyle(COLORINDEX[] piLineColor, LINESTYLE[] piLineIndex)
		{
			piLineIndex[0] = LINESTYLE.LI_NONE;
			return VSConstants.S_OK;
		}

		public int GetPriorityIndex(out int piPriorityIndex)
		{
			// 200, as for the other Names types.
			piPriorityIndex = 200;
			return VSConstants.S_OK;
		}

		public int GetVisualStyle(out uint pdwVisualFlags)
		{
			pdwVisualFlags = 2;
			return VSConstants.S_OK;
		}

		public int GetCanonicalName(out string pbstrNonLocalizeName)
		{
			// One string serves as canonical, description and display name.
			pbstrNonLocalizeName = "CS: Names (Namespaces)";
			return VSConstants.S_OK;
		}

		public int GetDescription(out string pbstrDesc)
		{
			pbstrDesc = "CS: Names (Namespaces)";
			return VSConstants.S_OK;
		}

		public int GetDisplayName(out string pbstrDisplayName)
		{
			pbstrDisplayName = "CS: Names (Namespaces)";
			return VSConstants.S_OK;
		}

		public int GetMergingPriority(out int piMergingPriority)
		{
			// 8192, as for the other Names types.
			piMergingPriority = 8192;
			return VSConstants.S_OK;
		}
	}

	// Marker provider for our tagger
	[Guid("EA35E820-E659-41d1-8F09-1495B0BA206B")]
		internal class CsMarkerProviderNamesTypes : IVsTextMarkerTypeProvider
	{
		/// <summary>
		/// Cache created on the first guidMarkerNamesTypes request and reused after that.
		/// </summary>
		private CsMarkerTypeNamesTypes _csTextMarkerType;
		public int GetTextMarkerType(ref Guid pguidMarker, out IVsPackageDefinedTextMarkerType ppMarkerType)
		{
			// Only guidMarkerNamesTypes is answered by this provider.
			if (pguidMarker == Guids.guidMarkerNamesTypes)
			{
				if (_csTextMarkerType == null)
					_csTextMarkerType = new CsMarkerTypeNamesTypes();
				ppMarkerType = _csTextMarkerType;
				return VSConstants.S_OK;
			}
			ppMarkerType = null;
			return -1;
		}
	}

	// Component that provides the TextMarkerType with our glyph color
	internal class CsMarkerTypeNamesTypes : IVsPackageDefinedTextMarkerType, IVsMergeableUIItem
	{
		public int DrawGlyphWithColors(IntPtr hdc, RECT[] pRect, int iMarkerType, IVsTextMarkerColorSet pMarkerColors, uint dwGlyphDrawFlags, int iLineHeight)
		{
			return VSConstants.S_OK;
		}

		public int GetBehaviorFlags(out uint pdwFlags)
		{
			pdwFlags = 0;
			return VSConstants.S_OK;
		}

		public int GetDefaultColors(COLORINDEX[] piForeground, COLORINDEX[] piBackground)
		{
			// Same green on black as the other Names types.
			piForeground[0] = COLORINDEX.CI_GREEN;
			piBackground[0] = COLORINDEX.CI_BLACK;
			return VSConstants.S_OK;
		}

		public int GetDefaultFontFlags(out uint pdwFontFlags)
		{
			// Bold, like the namespace type; only the methods type uses no font flags.
			pdwFontFlags = (uint) FONTFLAGS.FF_BOLD;
			return VSConstants.S_OK;
		}

		public int GetDefaultLineStyle(COLORINDEX[] piLineColor, LINESTYLE[] piLineIndex)
		{
			piLineIndex[0] = LINESTYLE.LI_NONE;
			return VSConstants.S_OK;
		}

		public int GetPriorityIndex(out int piPriorityIndex)
		{
			// 200, as for the other Names types.
			piPriorityIndex = 200;
			return VSConstants.S_OK;
		}

		public int GetVisualStyle(out uint pdwVisualFlags)
		{
			pdwVisualFlags = 2;
			return VSConstants.S_OK;
		}

		public int GetCanonicalName(out string pbstrNonLocalizeName)
		{
			// The same literal is used for all three name queries.
			pbstrNonLocalizeName = "CS: Names (Types)";
			return VSConstants.S_OK;
		}

		public int GetDescription(out string pbstrDesc)
		{
			pbstrDesc = "CS: Names (Types)";
			return VSConstants.S_OK;
		}

		public int GetDisplayName(out string pbstrDisplayName)
		{
			pbstrDisplayName = "CS: Names (Types)";
			return VSConstants.S_OK;
		}

		public int GetMergingPriority(out int piMergingPriority)
		{
			// 8192, as for the other Names types.
			piMergingPriority = 8192;
			return VSConstants.S_OK;
		}
	}

	//MarkerClient class for new CS line markers
	public class CsMarkerClient : IVsTextMarkerClient
	{
		/// <summary>
		/// Appended after the tooltip description, or shown alone when the description is empty.
		/// </summary>
		private const string S_HOW_TO_CLEAR = "Right-click and choose 'Clear Highlighting' to remove this operation's highlights";

		// Members.

		public IVsTextLineMarker theMarker;
		/// <summary>
		/// When true the context menu gets a "Clear Highlighting" entry; when false the command is
		/// hidden on the context menu.
		/// </summary>
		private bool _supportsClearing;
		/// <summary>
		/// The constructor stores this as given, and GetTipText reads its Length, so it must not be
		/// null.
		/// </summary>
		private string _toolTipDescription;
		/// <summary>
		/// Extra detail appended under "Details:" in the tooltip; as with the description, its
		/// Length is read, so it must not be null.
		/// </summary>
		private string _additionalInfo;

		// Events.

		public event InvalidatedEventHandler Invalidated;
		/// <summary>
		/// Raised by ExecMarkerCommand for any command item the editor runs on this marker.
		/// </summary>
		public event ExecCommandEventHandler ExecCommand;

		// Constructors.

		public CsMarkerClient(bool supportsClearing, string toolTipDescription, string additionalInfo)
		{
			// The three values are stored once and never changed by this class.
			_supportsClearing = supportsClearing;
			_toolTipDescription = toolTipDescription;
			_additionalInfo = additionalInfo;
		}


		#region IVsTextMarkerClient Members

		/// <summary>
		/// Ignores pMarker and iItem; every command raises ExecCommand once, or does nothing if no
		/// handler is attached, and S_OK is returned either way.
		/// </summary>
		public int ExecMarkerCommand(IVsTextMarker pMarker, int iItem)
		{
			if (ExecCommand != null)
				ExecCommand(this, new EventArgs());

			return VSConstants.S_OK;
		}

		/// <summary>
		/// Fills in either the menu text or the command flags, never both: pcmdf is left untouched
		/// when clearing is supported, and pbstrText is left untouched when it is not.
		/// </summary>
		public int GetMarkerCommandInfo(IVsTextMarker pMarker, int iItem, string[] pbstrText, uint[] pcmdf)
		{

			// The null check lets a caller query flags without asking for text; the array must
			// still have at least one slot.
			if (_supportsClearing)
			{
				// CommandInfo consists of a string (text to appear on the context menu)
				// and a flag which indicates whether the command is enables, disabled, etc.
				if (pbstrText != null)
					pbstrText[0] = "Clear Highlighting";
			}
			else
			{
				// Hides the command on the context menu for markers created with supportsClearing
				// false.
				pcmdf[0] = (uint)OLECMDF.OLECMDF_DEFHIDEONCTXTMENU;
			}

			return VSConstants.S_OK;
		}

		public int GetTipText(IVsTextMarker pMarker, string[] pbstrText)
		{
			// This optional function provides a tip text which can be included with the
			// actual text marker.
			if (_toolTipDescription.Length > 0)
			{
				// Example: description "Found 3" with additional info "  x  " gives "Found 3", a
				// newline, S_HOW_TO_CLEAR, a blank line, then "Details: x", since Trim removes the
				// spaces.
				pbstrText[0] = _toolTipDescription + Environment.NewLine + S_HOW_TO_CLEAR;
				if (_additionalInfo.Length > 0)
				{
					// The double newline leaves a blank line between the clearing hint and the
					// details.
					pbstrText[0] = pbstrText[0] + Environment.NewLine + Environment.NewLine + "Details: " + _additionalInfo.Trim();
				}
			}
			else
			{
				// With an empty description the additional info is ignored, and only the clearing
				// hint is shown.
				pbstrText[0] = S_HOW_TO_CLEAR;
			}

			return VSConstants.S_OK;
		}

		/// <summary>
		/// Raises Invalidated with empty EventArgs so owners can drop their reference to this
		/// marker; nothing happens if no handler is attached.
		/// </summary>
		public void MarkerInvalidated()
		{
			// Tells the marker client that it is now invalid 
			if (Invalidated != null)
				Invalidated(this, new EventArgs());
		}
		/// <summary>
		/// Changes to the marker need no action here; success is reported.
		/// </summary>
		public int OnAfterMarkerChange(IVsTextMarker pMarker)
		{
			return VSConstants.S_OK;
		}

		// Called when a portion of the text provided to the TextBuffer changes
		public void OnAfterSpanReload()
		{
			// Span reloads need no action from this client.
			return;
		}

		// Called when the text buffer is about to close
		public void OnBeforeBufferClose()
		{
			// Buffer close needs no cleanup here.
			return;
		}

		// Called when the text within the document buffer is saved
		public void OnBufferSave(string pszFileName)
		{
			// The saved file name is not used.
			return;
		}

		#endregion
	}

	// Marker provider for our tagger
	[Guid("5AC26C30-F07E-49f4-9C5A-1564E766D17B")]
		internal class CsMarkerProviderCA_DeadCode : IVsTextMarkerTypeProvider
	{
		/// <summary>
		/// Cache created on the first guidMarkerCA_DeadCode request and reused after that.
		/// </summary>
		private CsMarkerTypeCA_DeadCode _csTextMarkerType;
		public int GetTextMarkerType(ref Guid pguidMarker, out IVsPackageDefinedTextMarkerType ppMarkerType)
		{
			// Same pattern as the other providers: one GUID, lazy creation, then the same instance
			// on every later match.
			if (pguidMarker == Guids.guidMarkerCA_DeadCode)
			{
				if (_csTextMarkerType == null)
					_csTextMarkerType = new CsMarkerTypeCA_DeadCode();
				ppMarkerType = _csTextMarkerType;
				return VSConstants.S_OK;
			}
			ppMarkerType = null;
			// Unmatched GUIDs get a null type and a negative HRESULT.
			return -1;
		}
	}
}
