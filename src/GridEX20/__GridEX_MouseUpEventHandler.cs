/*
 * Button, Shift, X and Y all go by ref, so handler changes reach the caller.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_MouseUpEventHandler(
        [In, Out] ref short Button,
        [In, Out] ref short Shift,
        [In, Out] ref float X,
        [In, Out] ref float Y);
}
