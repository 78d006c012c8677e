/*
 * Drop effect values are 0, 1, 2 and Int32.MinValue, which has only the sign bit set.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("3DE3CF85-1475-4B94-B5A7-CCDF304F9A20")]
    public enum jgexOLEDropEffectConstants
    {
        jgexDropEffectNone = 0,
        jgexDropEffectCopy = 1,
        jgexDropEffectMove = 2,
        jgexDropEffectScroll = -2147483648,
    }
}
