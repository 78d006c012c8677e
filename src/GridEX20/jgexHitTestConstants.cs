/*
 * Hit-test results run from 0 to 7; jgexHTBackGround is declared second but holds 7, the highest
 * value, and nowhere is 0.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("7BC95D50-AEAB-4204-A98F-4CDFEDCC46C1")]
    public enum jgexHitTestConstants
    {
        jgexHTNoWhere = 0,
        jgexHTBackGround = 7,
        jgexHTGroupByBox = 1,
        jgexHTColumnHeader = 2,
        jgexHTRowHeader = 3,
        jgexHTNewRow = 4,
        jgexHTCell = 5,
        jgexHTCard = 6,
    }
}
