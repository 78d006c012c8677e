/*
 * Handler for FindNewAsked, an event raised with no arguments.
 */
namespace PelveRix
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __DocCrossRefs_FindNewAskedEventHandler();
}
