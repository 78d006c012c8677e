/*
 * Slider text positions: sldAboveLeft is 0 and sldBelowRight is 1.
 */
using System;
using System.Runtime.InteropServices;

namespace MsComCtl.EvleVia
{
	[Guid("F08DF951-8592-11D1-B16A-00C0F0283628")]
	public enum TextPositionConstants
	{
		sldAboveLeft,
		sldBelowRight
	}
}
