using System.Runtime.InteropServices;

namespace SyvoRix.VS10X.Common
{
    /// <summary>
    /// Service id under which VS10xCommonPackage proffers the OptionsService; the Guid is the one
    /// IOptionsService.2.cs gives for lookups across the package boundary.
    /// </summary>
    [Guid("44EE2BFF-9995-4833-A9B3-7BFA42585540")]
    public interface SID_OptionsService
    {
    }
}
