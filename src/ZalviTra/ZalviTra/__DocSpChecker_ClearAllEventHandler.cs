/*
 * Handler type for the parameterless ClearAll event of __DocSpChecker; it is hidden from COM.
 */
namespace ZalviTra
{
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [ComVisible(false)]
    public delegate void __DocSpChecker_ClearAllEventHandler();
}
