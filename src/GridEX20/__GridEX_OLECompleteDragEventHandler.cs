/*
 * Effect is passed by ref, so a handler can alter it for the caller.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_OLECompleteDragEventHandler(
        [In, Out] ref int Effect);
}
