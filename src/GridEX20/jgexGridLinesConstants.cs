/*
 * jgexGLBoth is -1, which has every bit set, so masking it with either 1 or 2 gives a nonzero
 * result.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("9B06F105-D333-4B19-9DC5-231B0D34D84E")]
    public enum jgexGridLinesConstants
    {
        jgexGLBoth = -1,
        jgexGLNone = 0,
        jgexGLVertical = 1,
        jgexGLHorizontal = 2,
    }
}
