/*
 * Edit control kinds; jgexEditCustom sits at -1, below jgexEditNone at 0, and the built-in editors
 * take 1 to 5.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("FA29A1E7-F160-40A6-B13C-077CF444FDDA")]
    public enum jgexEditTypeConstants
    {
        jgexEditCustom = -1,
        jgexEditNone = 0,
        jgexEditTextBox = 1,
        jgexEditCheckBox = 2,
        jgexEditDropDown = 3,
        jgexEditCalendarDropDown = 4,
        jgexEditCombo = 5,
    }
}
