/*
 * Handler signature carrying a column index, back and fore colours as stdole OLE_COLOR uints, and
 * a stdole font interface.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_InitCustomEditEventHandler(
        [In] short ColIndex,
        [In][ComAliasName("stdole.OLE_COLOR")] uint EditBackColor,
        [In][ComAliasName("stdole.OLE_COLOR")] uint EditForeColor,
        [In][MarshalAs(UnmanagedType.Interface)] stdole.StdFont EditFont);
}
