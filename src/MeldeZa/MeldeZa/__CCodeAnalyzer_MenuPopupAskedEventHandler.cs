/*
 * Delegate matching MenuPopupAsked on __CCodeAnalyzer parameter for parameter, including the BSTR
 * marshaling of HitExtraInfo, and not exposed to COM.
 */
namespace MeldeZa
{
    using System.Runtime.InteropServices;
    
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __CCodeAnalyzer_MenuPopupAskedEventHandler([In()] float X, [In()] float Y, [In()] bool Docked, [In()] bool GroupByBoxVisible, [In()] int RowCount, [In()] bool IsRowSelected, [In()] bool CanRefresh, [In()] [MarshalAs(UnmanagedType.BStr)] string HitExtraInfo);
}
