/*
 * Quality levels are negative, falling from draft at -1 to high at -4, so zero is unnamed.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("BF280838-33E2-42EF-8043-AD373634E007")]
    public enum jgexPPPrintQualityConstants
    {
        jgexPPDraft = -1,
        jgexPPLow = -2,
        jgexPPMedium = -3,
        jgexPPHigh = -4,
    }
}
