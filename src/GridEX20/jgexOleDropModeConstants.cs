/*
 * Drop mode is none at 0, the default, or manual at 1.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("504341F4-0264-489A-A563-7FBBAA3C521F")]
    public enum jgexOleDropModeConstants
    {
        jgexOleDropNone = 0,
        jgexOleDropManual = 1,
    }
}
