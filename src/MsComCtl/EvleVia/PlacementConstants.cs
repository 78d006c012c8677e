/*
 * Sides where tabs can be placed, valued 0 to 3 in declaration order.
 */
using System;
using System.Runtime.InteropServices;

namespace MsComCtl.EvleVia
{
	[Guid("1EFB6592-857C-11D1-B16A-00C0F0283628")]
	public enum PlacementConstants
	{
		tabPlacementTop,
		tabPlacementBottom,
		tabPlacementLeft,
		tabPlacementRight
	}
}
