/*
 * Comparison operators run from 0 to 9; equal, between and contains each have a negated partner
 * one value higher, such as jgexBetween 6 and jgexNotBetween 7.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("AC9006DA-8FAC-446E-816D-D70659749D29")]
    public enum jgexConditionOperatorConstants
    {
        jgexEqual = 0,
        jgexNotEqual = 1,
        jgexGreaterThan = 2,
        jgexLessThan = 3,
        jgexGreaterThanOrEqualTo = 4,
        jgexLessThanOrEqualTo = 5,
        jgexBetween = 6,
        jgexNotBetween = 7,
        jgexContains = 8,
        jgexNotContains = 9,
    }
}
