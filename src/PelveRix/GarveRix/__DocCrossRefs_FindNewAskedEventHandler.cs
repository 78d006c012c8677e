/*
 * Declares a delegate matching FindNewAsked on __DocCrossRefs, which takes no arguments.
 */
using System.Runtime.InteropServices;

namespace GarveRix
{
	[ComVisible(false)]
	public delegate void __DocCrossRefs_FindNewAskedEventHandler();
}
