/*
 * Column content kinds 0 to 3 are text, icon, icon with text, and check box.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("79FC0BE8-1B4E-4930-8D30-3BC36B259F84")]
    public enum jgexColumnTypeConstants
    {
        jgexText = 0,
        jgexIcon = 1,
        jgexIconAndText = 2,
        jgexCheckBox = 3,
    }
}
