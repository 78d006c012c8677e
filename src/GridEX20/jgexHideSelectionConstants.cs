/*
 * Selection display modes run from 0 to 2, and zero, the default, is jgexHideSelection.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("0B531933-DC07-4B6F-9131-184143B74659")]
    public enum jgexHideSelectionConstants
    {
        jgexHideSelection = 0,
        jgexHighLightInactive = 1,
        jgexHighLightNormal = 2,
    }
}
