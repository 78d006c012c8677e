/*
 * Parameterless handler signature with a void return and no arguments.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_FirstItemChangeEventHandler();
}
