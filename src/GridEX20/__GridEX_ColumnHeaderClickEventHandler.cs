/*
 * Handler signature receiving one JSColumn, marshalled as a COM interface.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_ColumnHeaderClickEventHandler(
        [In][MarshalAs(UnmanagedType.Interface)] JSColumn Column);
}
