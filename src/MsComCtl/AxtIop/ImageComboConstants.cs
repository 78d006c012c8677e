/*
 * Defines GUID-tagged border and appearance enums whose members are numbered implicitly from zero.
 */
namespace MsComCtl.AxtIop
{
    using System;
    using System.Runtime.InteropServices;

    [Guid("76B523C0-8579-11D1-B16A-00C0F0283628")]
    public enum BorderStyleConstants
    {
        ccNone,
        ccFixedSingle
    }

    [Guid("76B523C2-8579-11D1-B16A-00C0F0283628")]
    public enum AppearanceConstants
    {
        /// <summary>
        /// ccFlat is 0 and cc3D is 1.
        /// </summary>
        ccFlat,
        cc3D
    }
}
