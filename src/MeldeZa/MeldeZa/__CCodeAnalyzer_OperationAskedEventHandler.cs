/*
 * Delegate matching OperationAsked on __CCodeAnalyzer, taking a 16-bit command ID and BSTR text,
 * hidden from COM.
 */
namespace MeldeZa
{
    using System.Runtime.InteropServices;
    
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __CCodeAnalyzer_OperationAskedEventHandler([In()] short CommandID, [In()] [MarshalAs(UnmanagedType.BStr)] string AdditionalData);
}
