using System.Runtime.InteropServices;

namespace SyvoRix.VS10X.InsertDebugNames
{
    /// <summary>
    /// Service id under which VS10xInsertDebugNamesPackage proffers the service; callers pass this type
    /// to GetService.
    /// </summary>
    [Guid("D819F0D3-329D-44A4-A8AA-499CDCE161A3")]
    public interface SID_InsertDebugNamesService
    {
    }
}
