/*
 * Handler type for the parameterless CorrectionEnded callback of __CSpChecker; it is hidden from
 * COM.
 */
namespace ZalviTra
{
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [ComVisible(false)]
    public delegate void __CSpChecker_CorrectionEndedEventHandler();
}
