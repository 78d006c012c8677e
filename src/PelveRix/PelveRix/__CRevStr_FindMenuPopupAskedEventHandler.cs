/*
 * Matches __CRevStr.FindMenuPopupAsked. The ref parameters carry hit-test and grid state in and
 * back out, and ComVisible(false) keeps the delegate out of COM.
 */
namespace PelveRix
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __CRevStr_FindMenuPopupAskedEventHandler([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
}
