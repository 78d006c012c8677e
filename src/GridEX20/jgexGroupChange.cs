/*
 * Group change kinds are insert 0, delete 1 and move 2; the before-group-change handler receives
 * one of them.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("C46AFB94-047E-496F-8616-DEFB1ABA2026")]
    public enum jgexGroupChange
    {
        jgexGroupInsert = 0,
        jgexGroupDelete = 1,
        jgexGroupMove = 2,
    }
}
