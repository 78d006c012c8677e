/*
 * Two print colour modes start at 1, so the zero default has no name.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("2F43F823-F850-4E7D-9393-6CABBB2E82FF")]
    public enum jgexPPColorModeConstants
    {
        jgexPPCMMonochrome = 1,
        jgexPPCMColor = 2,
    }
}
