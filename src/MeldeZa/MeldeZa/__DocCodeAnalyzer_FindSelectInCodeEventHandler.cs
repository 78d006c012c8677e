/*
 * Delegate matching FindSelectInCode on __DocCodeAnalyzer, whose handler may replace the
 * referenced IDispatch object.
 */
namespace MeldeZa
{
    using System.Runtime.InteropServices;
    
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __DocCodeAnalyzer_FindSelectInCodeEventHandler([In()] [Out()] [MarshalAs(UnmanagedType.IDispatch)] ref object GridExControl);
}
