using System.Runtime.InteropServices;

namespace SyvoRix.VS10X.CodeMarker
{
  /// <summary>
  /// Service id under which VS10xCodeMarkerPackage proffers the YellowMarkerService.
  /// </summary>
  [Guid("8D2E6F13-4B7A-4C59-A0E3-6F1B9C2D7A48")]
  public interface SID_YellowMarkerService
  {
  }
}
