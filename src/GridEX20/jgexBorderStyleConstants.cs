/*
 * Border styles run from 0 to 3, with jgexNone as the zero default.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("5C242B50-42CA-4F54-B5C1-3E115F799421")]
    public enum jgexBorderStyleConstants
    {
        jgexNone = 0,
        jgexFixed = 1,
        jgexSingle3D = 2,
        jgexFlat = 3,
    }
}
