/*
 * Handler shape for __CCommentsChecker.SelectInCode, taking the line by value.
 */
namespace PelveRix
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __CCommentsChecker_SelectInCodeEventHandler([In] int Line);
}
