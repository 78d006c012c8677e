/*
 * Declares a delegate matching Refresh, carrying sGuid as a by-reference BSTR.
 */
using System.Runtime.InteropServices;

namespace GarveRix
{
	[ComVisible(false)]
	public delegate void __DocCrossRefs_RefreshEventHandler([In][Out][MarshalAs(UnmanagedType.BStr)] ref string sGuid);
}
