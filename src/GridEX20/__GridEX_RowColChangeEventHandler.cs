/*
 * Receives LastRow as an int and LastCol as a short, both by value.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_RowColChangeEventHandler(
        [In] int LastRow,
        [In] short LastCol);
}
