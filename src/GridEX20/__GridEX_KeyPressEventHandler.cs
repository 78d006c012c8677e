/*
 * KeyAscii is passed by ref, so a handler may rewrite it before the caller reads it back.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_KeyPressEventHandler(
        [In, Out] ref short KeyAscii);
}
