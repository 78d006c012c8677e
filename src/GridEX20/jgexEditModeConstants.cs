/*
 * Two-state edit mode: off is 0, the default, and on is 1.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("72C217B7-EF71-492C-96F6-85EFF26F9F7B")]
    public enum jgexEditModeConstants
    {
        jgexEditModeOff = 0,
        jgexEditModeOn = 1,
    }
}
