/*
 * Tick mark placements valued 0 to 3, with sldNoTicks as 3.
 */
using System;
using System.Runtime.InteropServices;

namespace MsComCtl.EvleVia
{
	[Guid("F08DF950-8592-11D1-B16A-00C0F0283628")]
	public enum TickStyleConstants
	{
		sldBottomRight,
		sldTopLeft,
		sldBoth,
		sldNoTicks
	}
}
