/*
 * Declares a delegate matching CollapseAll, carrying sGuid as a by-reference BSTR.
 */
using System.Runtime.InteropServices;

namespace GarveRix
{
	[ComVisible(false)]
	public delegate void __DocCrossRefs_CollapseAllEventHandler([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sGuid);
}
