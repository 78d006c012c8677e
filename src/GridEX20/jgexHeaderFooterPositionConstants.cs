/*
 * Positions start at 1, so the enum's zero default is not a named member.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("6825144D-F9D7-4F0B-85BB-1EF59A647F7B")]
    public enum jgexHeaderFooterPositionConstants
    {
        jgexHFCenter = 1,
        jgexHFLeft = 2,
        jgexHFRight = 3,
    }
}
