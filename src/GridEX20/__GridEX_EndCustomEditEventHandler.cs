/*
 * Handler signature receiving a short column index; nothing flows back to the caller.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_EndCustomEditEventHandler(
        [In] short ColIndex);
}
