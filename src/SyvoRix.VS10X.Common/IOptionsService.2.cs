/*
 * Declares, under a fixed Guid attribute, six read-write boolean switches that turn individual
 * editor highlight, marker and popup features on or off.
 */
namespace SyvoRix.VS10X.Common {
    #region Using Directives

    using System.Runtime.InteropServices;

    #endregion

    [Guid("44EE2BFF-9995-4833-A9B3-7BFA42585540")]
    public interface IOptionsService {

        bool ClassNameHighlightEnabled { get; set; }

        bool MethodNameHighlightEnabled { get; set; }

        bool DefinitionLinesHighlightEnabled { get; set; }

        bool YellowMarkerEnabled { get; set; }

        bool SelectionPopupEnabled { get; set; }
    
        bool MethodBlockHighlightEnabled { get; set; }
    }
}
