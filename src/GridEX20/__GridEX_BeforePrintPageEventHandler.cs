/*
 * Handler signature receiving PageNumber and nPages, both as ints passed by value.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_BeforePrintPageEventHandler(
        [In] int PageNumber, 
        [In] int nPages);
}
