/*
 * Declares a one-method dual COM interface that returns, as an int, the system metric for an
 * ESysMetric index passed by reference.
 */
namespace CyvaTor
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// reads system metrics
    /// </summary>
    [ComImport]
    [Guid("FE0B6B15-D1C0-44F3-8A2A-32E5356D435E")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _CSysMetrics
    {
        [DispId(1610809344)]
        int GetMetric([In] [Out] ref ESysMetric nIndex);
    }
}
