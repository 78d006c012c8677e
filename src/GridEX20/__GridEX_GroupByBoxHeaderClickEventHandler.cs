/*
 * Handler signature receiving one JSGroup, marshalled as a COM interface.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_GroupByBoxHeaderClickEventHandler(
        [In][MarshalAs(UnmanagedType.Interface)] JSGroup Group);
}
