/*
 * Handler signature receiving a short column index by value, with nothing returned.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_DropListEventHandler(
        [In] short ColIndex);
}
