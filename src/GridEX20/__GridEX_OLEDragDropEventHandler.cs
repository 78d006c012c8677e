/*
 * Data, Effect, Button, Shift, X and Y all go by ref, and Data is marshalled as an interface, so a
 * handler may replace any of them.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_OLEDragDropEventHandler(
        [In, Out][MarshalAs(UnmanagedType.Interface)] ref JSDataObject Data,
        [In, Out] ref int Effect,
        [In, Out] ref short Button,
        [In, Out] ref short Shift,
        [In, Out] ref float X,
        [In, Out] ref float Y);
}
