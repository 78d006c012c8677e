/*
 * Scrolling modes: ccScrollingStandard is 0 and ccScrollingSmooth is 1.
 */
using System;
using System.Runtime.InteropServices;

namespace MsComCtl.EvleVia
{
	[Guid("76B523C3-8579-11D1-B16A-00C0F0283628")]
	public enum ScrollingConstants
	{
		ccScrollingStandard,
		ccScrollingSmooth
	}
}
