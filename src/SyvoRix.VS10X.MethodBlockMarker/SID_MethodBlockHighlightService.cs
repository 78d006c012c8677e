using System.Runtime.InteropServices;

namespace SyvoRix.VS10X.MethodBlockMarker
{
    /// <summary>
    /// Service id under which VS10xMethodBlockMarkerPackage proffers the service; callers pass this type
    /// to GetService.
    /// </summary>
    [Guid("0D553425-16E7-48F2-8312-DBC435668A16")]
    public interface SID_MethodBlockHighlightService
    {
    }
}
