/*
 * Handler signature for a column move, receiving the column, a short NewPosition and a Cancel
 * interface.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_BeforeColMoveEventHandler(
        [In][MarshalAs(UnmanagedType.Interface)] JSColumn Column, 
        [In] short NewPosition, 
        [In][MarshalAs(UnmanagedType.Interface)] JSRetBoolean Cancel);
}
