/*
 * Horizontal picture positions are left, center and right at 0 to 2, then the two text-relative
 * placements at 3 and 4.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("0D01DDAE-774E-4062-A80C-487D343C1E1E")]
    public enum jgexHorzPictureAlignmentConstants
    {
        jgexHPALeft = 0,
        jgexHPACenter = 1,
        jgexHPARight = 2,
        jgexHPALeftOfText = 3,
        jgexHPARightOfText = 4,
    }
}
