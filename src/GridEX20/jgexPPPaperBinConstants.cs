/*
 * Paper bin choices are numbered 1 to 11, then 14 for jgexPPCassete; 0, 12 and 13 have no named
 * member, so casts of those give unnamed values.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("486C701C-7D36-41A8-BCF8-6AE1D869B19A")]
    public enum jgexPPPaperBinConstants
    {
        jgexPPUpper = 1,
        jgexPPLower = 2,
        jgexPPMiddle = 3,
        jgexPPManual = 4,
        jgexPPEnvelope = 5,
        jgexPPEnvManual = 6,
        jgexPPAuto = 7,
        jgexPPTractor = 8,
        jgexPPSmallFmt = 9,
        jgexPPLargeFmt = 10,
        jgexPPLargeCapacity = 11,
        jgexPPCassete = 14,
    }
}
