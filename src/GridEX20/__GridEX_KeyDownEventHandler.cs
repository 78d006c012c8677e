/*
 * KeyCode and Shift are ref in/out arguments, so a handler's changes reach the caller.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_KeyDownEventHandler(
        [In, Out] ref short KeyCode,
        [In, Out] ref short Shift);
}
