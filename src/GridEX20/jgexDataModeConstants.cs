/*
 * Bound modes are 0 and 1, and jgexUnbound is set apart at 99.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("D58F5977-E3B5-4922-A876-E46F5C140288")]
    public enum jgexDataModeConstants
    {
        jgexDAO = 0,
        jgexADO = 1,
        jgexUnbound = 99,
    }
}
