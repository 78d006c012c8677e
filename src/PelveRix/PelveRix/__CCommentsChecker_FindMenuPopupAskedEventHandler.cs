/*
 * Matches __CCommentsChecker.FindMenuPopupAsked for subscription. All seven arguments are by
 * reference, so a handler's changes flow back to the event source.
 */
namespace PelveRix
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __CCommentsChecker_FindMenuPopupAskedEventHandler([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
}
