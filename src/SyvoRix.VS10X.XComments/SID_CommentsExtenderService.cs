using System.Runtime.InteropServices;

namespace SyvoRix.VS10X.XComments
{
    /// <summary>
    /// Service id under which VS10xCommentsExtenderPackage proffers the service; callers pass this type
    /// to GetService.
    /// </summary>
    [Guid("0652F70F-EB81-4E9C-929E-A99DC2C96798")]
    public interface SID_CommentsExtenderService
    {
    }
}
