/*
 * Delegate a subscriber supplies for OnTimer; it takes no arguments.
 */
namespace SoldeLia
{
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void __CPropertyTips_OnTimerEventHandler();
}
