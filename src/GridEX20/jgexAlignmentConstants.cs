/*
 * Left, center and right alignment are 0, 1 and 2, so zero means left.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("BA1DE899-7280-42B2-AF7C-71702C69CDBF")]
    public enum jgexAlignmentConstants
    {
        jgexAlignLeft = 0,
        jgexAlignCenter = 1,
        jgexAlignRight = 2,
    }
}
