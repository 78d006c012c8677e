/*
 * Delegate matching FindMenuPopupAsked on __DocCodeAnalyzer. All six of its arguments are by
 * reference, so any change a handler makes is visible to the caller.
 */
namespace MeldeZa
{
    using System.Runtime.InteropServices;
    
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __DocCodeAnalyzer_FindMenuPopupAskedEventHandler([In()] [Out()] ref float X, [In()] [Out()] ref float Y, [In()] [Out()] ref bool GroupByBoxVisible, [In()] [Out()] ref int RowCount, [In()] [Out()] ref bool IsRowSelected, [In()] [Out()] [MarshalAs(UnmanagedType.BStr)] ref string HitExtraInfo);
}
