/*
 * Declares a delegate matching HistorySearch, which takes FindID as an In-only int.
 */
using System.Runtime.InteropServices;

namespace GarveRix
{
	[ComVisible(false)]
	public delegate void __DocCrossRefs_HistorySearchEventHandler([In] int FindID);
}
