/*
 * Header styles run from 0 to 3, with double 3D as the zero default.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("49D3F23C-C828-4FE8-A94E-43D05F28413E")]
    public enum jgexHeaderStyleConstants
    {
        jgexHSDouble3D = 0,
        jgexHSNoBorder = 1,
        jgexHSSingleFlat = 2,
        jgexHSSingle3D = 3,
    }
}
