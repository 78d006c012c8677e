/*
 * Handler type matching __CSpChecker.SpellMenuPopupAsked, with the same seven ref parameters in
 * the same order; ComVisible(false) hides it from COM.
 */
namespace ZalviTra
{
    using GridEX20;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [ComVisible(false)]
    public delegate void __CSpChecker_SpellMenuPopupAskedEventHandler([In, Out] ref jgexHitTestConstants iHitTest, [In, Out] ref bool Docked, [In, Out] ref bool GroupByBoxVisible, [In, Out] ref int RowCount, [In, Out] ref bool IsRowSelected, [In, Out] ref bool CanRefresh, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
}
