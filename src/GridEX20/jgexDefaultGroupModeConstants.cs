/*
 * Groups start expanded at 0 or collapsed at 1, so zero means expanded.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("AC547F0D-F1FD-4056-9796-DD55E4736C0B")]
    public enum jgexDefaultGroupModeConstants
    {
        jgexDGMExpanded = 0,
        jgexDGMCollapsed = 1,
    }
}
