/*
 * Aggregate choices are numbered 0 to 7, with jgexAggregateNone at 0 as the enum's default value.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("DC5B4EA5-C9CB-41A5-A421-65742EBD3B1A")]
    public enum jgexAggregateFunctionConstants
    {
        jgexAggregateNone = 0,
        jgexCount = 1,
        jgexSum = 2,
        jgexAvg = 3,
        jgexMin = 4,
        jgexMax = 5,
        jgexStdDev = 6,
        jgexValueCount = 7,
    }
}
