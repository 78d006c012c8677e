/*
 * KeyCode and Shift go by ref in/out, as in the key-down handler, so changes return.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_KeyUpEventHandler(
        [In, Out] ref short KeyCode,
        [In, Out] ref short Shift);
}
