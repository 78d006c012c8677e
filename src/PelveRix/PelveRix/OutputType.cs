/*
 * Names three output kinds, numbered 0, 1 and 2 in the order they are declared, and attaches a COM
 * Guid.
 */
using System;
using System.Runtime.InteropServices;

namespace PelveRix
{
    [Guid("3CC5CCEE-8AD8-44B9-8062-23A546F0C59B")]
    public enum OutputType
    {
        outputFindReferences,
        outputReviewStrings,
        outputCommentsChecker
    }
}
