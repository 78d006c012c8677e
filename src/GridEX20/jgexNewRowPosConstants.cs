/*
 * New row position is jgexTop at 0, the default, or jgexBottom at 1.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("E0E43B58-F296-42EB-A2A2-305DE344ACD1")]
    public enum jgexNewRowPosConstants
    {
        jgexTop = 0,
        jgexBottom = 1,
    }
}
