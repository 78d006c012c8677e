/*
 * Holds the six feature switches as plain auto-properties, and the constructor sets all six in
 * declaration order. VS10xCommonPackage registers one instance, and DteAdapter.OptionsService
 * fetches whatever is registered. Holders of that same instance therefore see each other's
 * changes, since nothing copies or persists the values.
 */
namespace SyvoRix.VS10X.Common
{
    public class OptionsService : IOptionsService
    {
        public bool ClassNameHighlightEnabled { get; set; }
        public bool MethodNameHighlightEnabled { get; set; }
        public bool DefinitionLinesHighlightEnabled { get; set; }
        public bool YellowMarkerEnabled { get; set; }
        public bool SelectionPopupEnabled { get; set; }
        public bool MethodBlockHighlightEnabled { get; set; }

        public OptionsService(bool classNameHighlightEnabled, bool methodNameHighlightEnabled, bool definitionLinesHighlightEnabled, 
            bool yellowMarkerEnabled, bool selectionPopupEnabled, bool methodBlockHighlightEnabled)
        {
            ClassNameHighlightEnabled = classNameHighlightEnabled;
            MethodNameHighlightEnabled = methodNameHighlightEnabled;
            DefinitionLinesHighlightEnabled = definitionLinesHighlightEnabled;
            YellowMarkerEnabled = yellowMarkerEnabled;
            SelectionPopupEnabled = selectionPopupEnabled;
            MethodBlockHighlightEnabled = methodBlockHighlightEnabled;
        }
    }
}
