/*
 * Receives a column index, the edit area's left, top, width and height as floats, and a visibility
 * flag, all by value.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_ShowCustomEditEventHandler(
        [In] short ColIndex,
        [In] float EditLeft,
        [In] float EditTop,
        [In] float EditWidth,
        [In] float EditHeight,
        [In] bool EditVisible);
}
