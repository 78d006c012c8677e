/*
 * Null handling choices run from 0 to 2, with automatic as the zero default.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("1CEF777A-6BE8-44D4-BE91-2067C4DE9FFD")]
    public enum jgexNullBehaviorConstants
    {
        jgexNBAutomatic = 0,
        jgexNBNull = 1,
        jgexNBEmptyString = 2,
    }
}
