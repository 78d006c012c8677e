/*
 * Handler for HistorySearch; FindID arrives by value, one way only.
 */
namespace PelveRix
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __DocCrossRefs_HistorySearchEventHandler([In] int FindID);
}
