/*
 * Handler for Highlight; bState is marshalled in and back out.
 */
namespace PelveRix
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __DocCrossRefs_HighlightEventHandler([In, Out] ref bool bState);
}
