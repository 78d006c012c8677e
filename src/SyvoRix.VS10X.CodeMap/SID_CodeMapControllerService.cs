namespace SyvoRix.VS10X.CodeMap
{
    using System.Runtime.InteropServices;
    /// <summary>
    /// Service id under which VS10xCodeMapPackage proffers the CodeMapControllerService.
    /// </summary>
    [Guid("E6B4A219-3C8D-4F07-9B25-D1A7C3E8F460")]
    public interface SID_CodeMapControllerService
    {
    }
}
