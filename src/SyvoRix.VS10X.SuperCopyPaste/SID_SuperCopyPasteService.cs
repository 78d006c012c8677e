using System.Runtime.InteropServices;

namespace SyvoRix.VS10X.SuperCopyPaste
{
    /// <summary>
    /// Service id under which VS10xSuperCopyPastePackage proffers the service; callers pass this type
    /// to GetService.
    /// </summary>
    [Guid("8C655150-D7E6-42B2-B602-E7CADECA2018")]
    public interface SID_SuperCopyPasteService
    {
    }
}
