/*
 * Delegate matching Highlight on __DocCodeAnalyzer, whose handler may change bState through the
 * reference.
 */
namespace MeldeZa
{
    using System.Runtime.InteropServices;
    
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __DocCodeAnalyzer_HighlightEventHandler([In()] [Out()] ref bool bState);
}
