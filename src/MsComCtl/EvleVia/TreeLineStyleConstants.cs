/*
 * Tree line modes: tvwTreeLines is 0 and tvwRootLines is 1.
 */
using System;
using System.Runtime.InteropServices;

namespace MsComCtl.EvleVia
{
	[Guid("C74190B1-8589-11D1-B16A-00C0F0283628")]
	public enum TreeLineStyleConstants
	{
		tvwTreeLines,
		tvwRootLines
	}
}
