/*
 * Column button styles, where 0 means no button and is the enum's default value.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("5ACD6561-F9A7-4B59-9AA4-B4D26FC83BA4")]
    public enum jgexButtonStyleConstants
    {
        jgexNoButton = 0,
        jgexButtonEllipsis = 1,
        jgexButtonDownArrow = 2,
    }
}
