/*
 * Format codes are listed out of numeric order, with jgexCFEMetafile (14) before jgexCFDIB (8),
 * and jgexCFRTF is the only negative value.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("9DF394DF-524D-4F85-85D6-4EF32492312E")]
    public enum jgexDataFormatConstants
    {
        jgexCFText = 1,
        jgexCFBitmap = 2,
        jgexCFMetaFile = 3,
        jgexCFEMetafile = 14,
        jgexCFDIB = 8,
        jgexCFPalette = 9,
        jgexCFFiles = 15,
        jgexCFRTF = -16639,
    }
}
