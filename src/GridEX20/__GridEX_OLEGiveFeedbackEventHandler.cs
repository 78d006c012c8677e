/*
 * Effect and DefaultCursors both go by ref, so a handler can change either.
 */
using System.Runtime.InteropServices;

namespace GridEX20
{
    [ComVisible(false)]
    public delegate void __GridEX_OLEGiveFeedbackEventHandler(
        [In, Out] ref int Effect,
        [In, Out] ref bool DefaultCursors);
}
