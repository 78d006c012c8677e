/*
 * Handler signature receiving only a short column index, passed by value.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_ColButtonClickEventHandler(
        [In] short ColIndex);
}
