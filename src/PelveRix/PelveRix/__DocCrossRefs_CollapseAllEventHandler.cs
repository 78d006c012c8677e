/*
 * Handler for CollapseAll; sGuid is a BSTR passed both ways.
 */
namespace PelveRix
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __DocCrossRefs_CollapseAllEventHandler([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sGuid);
}
