/*
 * Declares a delegate matching the five-argument FindMenuPopupAsked on __DocCrossRefs, with all
 * arguments passed by reference.
 */
using System.Runtime.InteropServices;
using GridEX20;

namespace GarveRix
{
	[ComVisible(false)]
	public delegate void __DocCrossRefs_FindMenuPopupAskedEventHandler([In][Out] ref jgexHitTestConstants iHitTest, [In][Out] ref bool GroupByBoxVisible, [In][Out] ref int RowCount, [In][Out] ref bool IsRowSelected, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
}
