/*
 * Delegate with the same parameters and marshaling as BrowseInCodeAsked on __CCodeAnalyzer, hidden
 * from COM.
 */
namespace MeldeZa
{
    using System.Runtime.InteropServices;
    
    
    [System.Runtime.InteropServices.ComVisibleAttribute(false)]
    public delegate void __CCodeAnalyzer_BrowseInCodeAskedEventHandler([In()] [MarshalAs(UnmanagedType.Interface)] EnvDTE.ProjectItem oProjectItem, [In()] int iLine, [In()] int iCol);
}
