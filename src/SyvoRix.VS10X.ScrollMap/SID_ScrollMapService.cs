using System.Runtime.InteropServices;

namespace SyvoRix.VS10X.ScrollMap
{
    /// <summary>
    /// Service id under which VS10xScrollMapPackage proffers the ScrollMapService.
    /// </summary>
    [Guid("5B0D3E41-7C2A-4F6B-9E18-3A94C2D7B605")]
    public interface SID_ScrollMapService
    {
    }
}
