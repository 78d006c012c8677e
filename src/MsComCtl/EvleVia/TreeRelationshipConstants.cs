/*
 * Relations between tree nodes, valued 0 to 4 from tvwFirst to tvwChild.
 */
using System;
using System.Runtime.InteropServices;

namespace MsComCtl.EvleVia
{
	[Guid("C74190B3-8589-11D1-B16A-00C0F0283628")]
	public enum TreeRelationshipConstants
	{
		tvwFirst,
		tvwLast,
		tvwNext,
		tvwPrevious,
		tvwChild
	}
}
