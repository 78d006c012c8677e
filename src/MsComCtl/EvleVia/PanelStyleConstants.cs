/*
 * Panel content kinds, valued 0 to 7 in order, so reordering them would change the values COM
 * receives.
 */
using System;
using System.Runtime.InteropServices;

namespace MsComCtl.EvleVia
{
	[Guid("8E3867A9-8586-11D1-B16A-00C0F0283628")]
	public enum PanelStyleConstants
	{
		sbrText,
		sbrCaps,
		sbrNum,
		sbrIns,
		sbrScrl,
		sbrTime,
		sbrDate,
		sbrKana
	}
}
