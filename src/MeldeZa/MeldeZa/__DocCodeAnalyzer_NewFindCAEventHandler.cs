/*
 * Parameterless delegate matching NewFindCA on __DocCodeAnalyzer, marked invisible to COM.
 */
namespace MeldeZa
{
    
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __DocCodeAnalyzer_NewFindCAEventHandler();
}
