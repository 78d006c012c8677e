/*
 * Parameterless handler signature; no state passes in either direction.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_LeftColChangeEventHandler();
}
