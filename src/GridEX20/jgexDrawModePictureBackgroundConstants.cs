/*
 * Background picture draw modes are center 0, tile 1 and stretch 2.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("2BB5B0A0-D937-416D-853F-AF03DE047CA7")]
    public enum jgexDrawModePictureBackgroundConstants
    {
        jgexDMCenter = 0,
        jgexDMTile = 1,
        jgexDMStretch = 2,
    }
}
