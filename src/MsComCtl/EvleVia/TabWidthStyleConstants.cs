/*
 * Width modes: tabJustified is 0, tabNonJustified is 1 and tabFixed is 2.
 */
using System;
using System.Runtime.InteropServices;

namespace MsComCtl.EvleVia
{
	[Guid("1EFB6590-857C-11D1-B16A-00C0F0283628")]
	public enum TabWidthStyleConstants
	{
		tabJustified,
		tabNonJustified,
		tabFixed
	}
}
