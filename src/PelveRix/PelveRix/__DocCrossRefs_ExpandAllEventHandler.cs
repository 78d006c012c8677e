/*
 * Handler for ExpandAll, which takes sGuid by reference like CollapseAll.
 */
namespace PelveRix
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __DocCrossRefs_ExpandAllEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
}
