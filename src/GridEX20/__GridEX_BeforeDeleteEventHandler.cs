/*
 * Handler signature whose only argument is a Cancel object marshalled as a COM interface.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_BeforeDeleteEventHandler(
        [In][MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
}
