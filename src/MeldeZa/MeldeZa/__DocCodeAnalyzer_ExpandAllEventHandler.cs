/*
 * Parameterless delegate matching ExpandAll on __DocCodeAnalyzer, marked invisible to COM.
 */
namespace MeldeZa
{
    
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __DocCodeAnalyzer_ExpandAllEventHandler();
}
