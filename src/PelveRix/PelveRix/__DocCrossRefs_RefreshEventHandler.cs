/*
 * Handler for Refresh, which takes sGuid by reference like NewFind.
 */
namespace PelveRix
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __DocCrossRefs_RefreshEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
}
