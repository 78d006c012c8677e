/*
 * Two status bar modes: sbrNormal is 0 and sbrSimple is 1.
 */
using System;
using System.Runtime.InteropServices;

namespace MsComCtl.EvleVia
{
	[Guid("8E3867A0-8586-11D1-B16A-00C0F0283628")]
	public enum SbarStyleConstants
	{
		sbrNormal,
		sbrSimple
	}
}
