/*
 * Button and Shift are passed by value, unlike the mouse handlers' ref arguments.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_RowDragEventHandler(
        [In] short Button,
        [In] short Shift);
}
