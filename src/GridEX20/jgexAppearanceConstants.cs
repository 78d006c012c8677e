/*
 * Five appearance styles run from flat at 0 to 3D sunken at 4; the Guid attribute fixes the enum's
 * COM identity.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("84400295-B3B1-4821-9B03-6E778DEA4405")]
    public enum jgexAppearanceConstants
    {
        jgexAppearanceFlat = 0,
        jgexAppearanceSingle3DRaised = 1,
        jgexAppearanceSingle3DSunken = 2,
        jgexAppearance3DRaised = 3,
        jgexAppearance3DSunken = 4,
    }
}
