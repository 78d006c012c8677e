/*
 * Takes the same arguments as the drag-drop handler plus a ref State short; every parameter is
 * in/out, so a handler's changes return to the caller.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_OLEDragOverEventHandler(
        [In, Out][MarshalAs(UnmanagedType.Interface)] ref JSDataObject Data,
        [In, Out] ref int Effect,
        [In, Out] ref short Button,
        [In, Out] ref short Shift,
        [In, Out] ref float X,
        [In, Out] ref float Y,
        [In, Out] ref short State);
}
