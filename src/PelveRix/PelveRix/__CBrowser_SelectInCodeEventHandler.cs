/*
 * Handler shape for __CBrowser.SelectInCode, receiving the line by value.
 */
namespace PelveRix
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __CBrowser_SelectInCodeEventHandler([In] int Line);
}
