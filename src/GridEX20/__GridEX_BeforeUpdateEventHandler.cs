/*
 * Handler signature whose only argument is a Cancel object passed as an interface.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_BeforeUpdateEventHandler(
        [In][MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
}
