/*
 * Button, Shift, X and Y all go by ref, so a handler's changes reach the caller.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_MouseDownEventHandler(
        [In, Out] ref short Button,
        [In, Out] ref short Shift,
        [In, Out] ref float X,
        [In, Out] ref float Y);
}
