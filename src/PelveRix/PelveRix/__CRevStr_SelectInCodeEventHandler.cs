/*
 * Handler shape for __CRevStr.SelectInCode, with the line passed one way.
 */
namespace PelveRix
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __CRevStr_SelectInCodeEventHandler([In] int Line);
}
