/*
 * Group footer styles are none 0, caption 1 and totals 2, so zero means no footer.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("1A9B4CD3-180E-42BE-9DC4-B966B26DCC3D")]
    public enum jgexGroupFooterStyleConstants
    {
        jgexNoGroupFooter = 0,
        jgexCaptionGroupFooter = 1,
        jgexTotalsGroupFooter = 2,
    }
}
