/*
 * Bevel styles a panel can take, valued 0 to 2 in declaration order.
 */
using System;
using System.Runtime.InteropServices;

namespace MsComCtl.EvleVia
{
	[Guid("8E3867A8-8586-11D1-B16A-00C0F0283628")]
	public enum PanelBevelConstants
	{
		sbrNoBevel,
		sbrInset,
		sbrRaised
	}
}
