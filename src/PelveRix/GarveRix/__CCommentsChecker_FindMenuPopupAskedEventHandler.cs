/*
 * Declares a delegate whose parameters match FindMenuPopupAsked on __CCommentsChecker, with every
 * argument passed in and out by reference.
 */
using System.Runtime.InteropServices;
using GridEX20;

namespace GarveRix
{
	[ComVisible(false)]
	public delegate void __CCommentsChecker_FindMenuPopupAskedEventHandler([In][Out] ref jgexHitTestConstants iHitTest, [In][Out] ref bool Docked, [In][Out] ref bool GroupByBoxVisible, [In][Out] ref int RowCount, [In][Out] ref bool IsRowSelected, [In][Out] ref bool CanRefresh, [In][Out][MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
}
