/*
 * Portrait is 1 and landscape is 2, so the zero default has no name.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("9594FAA5-8B21-4135-AB65-2790B0D96AE9")]
    public enum jgexPPOrientationConstants
    {
        jgexPPPortrait = 1,
        jgexPPLandscape = 2,
    }
}
