/*
 * Handler signature for a group change, receiving the group, an insert, delete or move kind, a
 * short position, and Cancel.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_BeforeGroupChangeEventHandler(
        [In][MarshalAs(UnmanagedType.Interface)] JSGroup Group, 
        [In] jgexGroupChange ChangeOperation, 
        [In] short GroupPosition, 
        [In][MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
}
