/*
 * Line styles are solid 0, dashes 1 and small dots 2, with solid as the default.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("3C9DA3F5-8DE1-434F-9C8D-0060D02A70DB")]
    public enum jgexGridLineStyleConstants
    {
        jgexGLSSolid = 0,
        jgexGLSDashes = 1,
        jgexGLSSmallDots = 2,
    }
}
