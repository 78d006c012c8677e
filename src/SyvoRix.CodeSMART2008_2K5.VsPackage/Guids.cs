/*
 * Holds the identifiers for the package and for each custom text marker type, each kept as a const
 * string and, for marker types and the package, also as a static readonly Guid parsed from that
 * string. The const form can be used in attribute arguments, such as the Guid attribute on each
 * marker provider class, which a readonly field cannot. Each marker has a pair of strings: one for
 * its provider service class and one for the marker type itself, and only the marker-type string
 * is parsed. At runtime a provider compares the incoming pguidMarker with the parsed field to
 * decide whether to return its marker type object.
 */
using System;

namespace SyvoRix.CodeSMART2008_2K5.VsPackage
{
	/// <summary>
	/// The readonly Guid fields are built when the class is first used, so a malformed string would
	/// make that first use throw a TypeInitializationException.
	/// </summary>
	static class Guids
	{
		// These are all the GUIDS of all the defined visual studio components
		// note that visual studio must know of there existence at the registery phase (installation)
		// this is why we use package attributes to register the custom objects (tags, margins, etc)

		internal const string sGuidPkg = "9E9A5914-5BF4-436F-81B3-30E7F73DE9E9";

		// find and replace tag
		internal const string sGuidServiceMarkerFindAndReplace = "17749C5E-8B80-4d16-B9F7-38D886302D5F";
        /// <summary>
        /// The service string of this pair goes on the provider class's Guid attribute, while this
        /// marker string becomes guidMarkerFindAndReplace, which the provider checks in
        /// GetTextMarkerType.
        /// </summary>
        internal const string sGuidMarkerFindAndReplace = "02C65383-C4B5-46b4-B763-B55AF154824E";

        // find and replace tag 2
        internal const string sGuidServiceMarkerFindAndReplace2 = "AFBA13B4-E749-4bb8-9F8E-569442D5F04F";
        internal const string sGuidMarkerFindAndReplace2 = "02B2EF39-54A9-418e-9706-394E371EBC06";

        // find references tag
        internal const string sGuidServiceMarkerFindReferences = "C2D81B5F-7633-414a-91FD-98E5124F1040";
        internal const string sGuidMarkerFindReferences = "6F94C4B5-E284-4289-BB39-9738C49605EA";

        // find bookmarks tag
        internal const string sGuidServiceMarkerFindBookmarks = "56058F32-6CFF-4bd0-9DC8-4F5942F4D195";
        internal const string sGuidMarkerFindBookmarks = "191FDFFA-C62C-457e-A6D8-E533F5185B17";

        // ca tags
        internal const string sGuidServiceMarkerCA_DeadCode = "5AC26C30-F07E-49f4-9C5A-1564E766D17B";
        /// <summary>
        /// This string becomes guidMarkerCA_DeadCode below; changing it changes which pguidMarker
        /// value selects the dead-code marker.
        /// </summary>
        internal const string sGuidMarkerCA_DeadCode = "968FF510-9D72-4438-A9F5-29E2FD57A134";
        internal const string sGuidServiceMarkerCA_CodeComplexity = "851AAD92-9BE1-42e1-9202-9FBFA0E93608";
        internal const string sGuidMarkerCA_CodeComplexity = "F5903FB4-CE56-4776-AD66-B99255F5206E";
        internal const string sGuidServiceMarkerCA_CodingStandards = "BAE477B9-0A30-4c69-86A7-0FBDE928F018";
        internal const string sGuidMarkerCA_CodingStandards = "B27091E3-ACBE-466b-B6E0-EA4414EEA84D";
        internal const string sGuidServiceMarkerCA_PotentialProblems = "AD9ACDF5-20C7-42f7-9FDA-5EBEFD4B8B56";
        internal const string sGuidMarkerCA_PotentialProblems = "A04AABD2-B3F3-4381-9B1B-FBBD6A3B099F";
        internal const string sGuidServiceMarkerCA_SpeedOptimizations = "9B043C72-5159-4f7a-9337-D3B4933A826F";
        internal const string sGuidMarkerCA_SpeedOptimizations = "D12AE913-E6ED-4eb5-A07C-8215E7DAF161";

        // spelling tag
        internal const string sGuidServiceMarkerSpellingChecker = "63BE0DCB-9D18-4db7-9242-E5C3B25E4B77";
        internal const string sGuidMarkerSpellingChecker = "2646A796-1C50-42fa-9A3F-A87AAC164670";

        // review strings tag
        internal const string sGuidServiceMarkerReviewStrings = "94321AFD-8A34-46c2-98AF-3FE6BBEF433F";
        internal const string sGuidMarkerReviewStrings = "96415CC2-1AB3-4ba8-AB0C-92982069347E";

		// name review tags
		internal const string sGuidServiceMarkerNamesTypes = "EA35E820-E659-41d1-8F09-1495B0BA206B";
		internal const string sGuidMarkerNamesTypes = "5BE000D1-49BE-4927-ADCA-C51CB056539B";
		internal const string sGuidServiceMarkerNamesNamespaces = "909D8BD0-B4BC-4e43-9009-2EF047267F67";
		internal const string sGuidMarkerNamesNamespaces = "2F2458A2-0143-43cc-BC92-2140B019A19A";
		internal const string sGuidServiceMarkerNamesMethods = "3E6813F5-AEFC-4365-A68D-39F313AA5FC5";
		internal const string sGuidMarkerNamesMethods = "36C90ECC-BF5B-46e8-8595-B23825E40B41";

        // auto text tag
        internal const string sGuidServiceMarkerAutoText = "2CB13472-F38D-4105-AC1F-D169FCBF1DC3";
        internal const string sGuidMarkerAutoText = "7611C7A9-C5FC-4b58-A44D-98AED068C985";

        /// <summary>
        /// Guid parsing ignores letter case, so the mixed-case hex above parses as written; the
        /// resulting fields compare by value with ==, as each provider does.
        /// </summary>
        static internal readonly Guid guidPkg = new Guid(sGuidPkg);
        static internal readonly Guid guidMarkerFindAndReplace = new Guid(sGuidMarkerFindAndReplace);
        static internal readonly Guid guidMarkerFindAndReplace2 = new Guid(sGuidMarkerFindAndReplace2);
        static internal readonly Guid guidMarkerFindReferences = new Guid(sGuidMarkerFindReferences);
        static internal readonly Guid guidMarkerFindBookmarks = new Guid(sGuidMarkerFindBookmarks);
        static internal readonly Guid guidMarkerCA_DeadCode = new Guid(sGuidMarkerCA_DeadCode);
        static internal readonly Guid guidMarkerCA_CodeComplexity = new Guid(sGuidMarkerCA_CodeComplexity);
        static internal readonly Guid guidMarkerCA_CodingStandards = new Guid(sGuidMarkerCA_CodingStandards);
        static internal readonly Guid guidMarkerCA_PotentialProblems = new Guid(sGuidMarkerCA_PotentialProblems);
        static internal readonly Guid guidMarkerCA_SpeedOptimizations = new Guid(sGuidMarkerCA_SpeedOptimizations);
        static internal readonly Guid guidMarkerSpellingChecker = new Guid(sGuidMarkerSpellingChecker);
        static internal readonly Guid guidMarkerReviewStrings = new Guid(sGuidMarkerReviewStrings);
		static internal readonly Guid guidMarkerNamesTypes = new Guid(sGuidMarkerNamesTypes);
		static internal readonly Guid guidMarkerNamesNamespaces = new Guid(sGuidMarkerNamesNamespaces);
		static internal readonly Guid guidMarkerNamesMethods = new Guid(sGuidMarkerNamesMethods);
        /// <summary>
        /// Each marker-type string above has a parsed field here; adding a marker means adding its
        /// service and marker strings plus one such field.
        /// </summary>
        static internal readonly Guid guidMarkerAutoText = new Guid(sGuidMarkerAutoText);
    };
}
