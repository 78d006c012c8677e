/*
 * Matches the five-argument popup event of __DocCrossRefs, so it differs from the seven-argument
 * handlers of the other event interfaces.
 */
namespace PelveRix
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __DocCrossRefs_FindMenuPopupAskedEventHandler([In, Out] ref GridEX20.jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
}
