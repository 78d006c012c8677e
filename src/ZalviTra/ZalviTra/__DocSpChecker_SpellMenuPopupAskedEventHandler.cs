/*
 * Handler type matching __DocSpChecker.SpellMenuPopupAsked; its five ref parameters let a handler
 * update the flags, row count or HitExtraInfo for the caller.
 */
namespace ZalviTra
{
    using GridEX20;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [ComVisible(false)]
    public delegate void __DocSpChecker_SpellMenuPopupAskedEventHandler([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
}
