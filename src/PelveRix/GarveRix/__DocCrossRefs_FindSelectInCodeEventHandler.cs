/*
 * Declares a delegate matching FindSelectInCode, receiving the grid as an IDispatch object
 * reference.
 */
using System.Runtime.InteropServices;

namespace GarveRix
{
	[ComVisible(false)]
	public delegate void __DocCrossRefs_FindSelectInCodeEventHandler([In][Out][MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
}
