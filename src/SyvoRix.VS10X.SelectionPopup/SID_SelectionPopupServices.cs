using System.Runtime.InteropServices;

namespace SyvoRix.VS10X.SelectionPopup
{
    /// <summary>
    /// Service id under which VS10xSelectionPopupPackage proffers the service; callers pass this type
    /// to GetService.
    /// </summary>
    [Guid("430BB297-D5F6-47AA-8090-3C000754BDFB")]
    public interface SID_SelectionPopupEventsService
    {
    }

    /// <summary>
    /// Service id under which VS10xSelectionPopupPackage proffers the service; callers pass this type
    /// to GetService.
    /// </summary>
    [Guid("B1AEE53E-27F1-4158-8F85-BFAE19199BA1")]
    public interface SID_SelectionPopupControllerService
    {
    }
}
