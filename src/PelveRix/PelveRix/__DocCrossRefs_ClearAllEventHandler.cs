/*
 * Handler shape for __DocCrossRefs.ClearAll; the event carries no arguments.
 */
namespace PelveRix
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __DocCrossRefs_ClearAllEventHandler();
}
