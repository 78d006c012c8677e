/*
 * Parameterless handler signature; the handler gets no arguments and returns nothing.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_DblClickEventHandler();
}
