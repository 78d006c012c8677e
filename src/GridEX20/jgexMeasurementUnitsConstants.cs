/*
 * Two units are defined: inches at 0, the default, and jgexMUMilimeters at 1.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("71D3F068-74EC-432E-9A23-BA124F237856")]
    public enum jgexMeasurementUnitsConstants
    {
        jgexMUInches = 0,
        jgexMUMilimeters = 1,
    }
}
