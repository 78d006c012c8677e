/*
 * Tree display styles valued 0 to 7 in order; for example, tvwTreelinesText is 4, so reordering
 * would change what COM receives.
 */
using System;
using System.Runtime.InteropServices;

namespace MsComCtl.EvleVia
{
	[Guid("C74190B2-8589-11D1-B16A-00C0F0283628")]
	public enum TreeStyleConstants
	{
		tvwTextOnly,
		tvwPictureText,
		tvwPlusMinusText,
		tvwPlusPictureText,
		tvwTreelinesText,
		tvwTreelinesPictureText,
		tvwTreelinesPlusMinusText,
		tvwTreelinesPlusMinusPictureText
	}
}
