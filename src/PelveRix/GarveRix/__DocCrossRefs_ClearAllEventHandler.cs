/*
 * Declares a delegate matching ClearAll on __DocCrossRefs, which takes no arguments.
 */
using System.Runtime.InteropServices;

namespace GarveRix
{
	[ComVisible(false)]
	public delegate void __DocCrossRefs_ClearAllEventHandler();
}
