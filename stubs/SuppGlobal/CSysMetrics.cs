// Stand-in for the support library's system metrics object (SolvaRen.CSysMetricsClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CSysMetrics`. GetMetric answers the GetSystemMetrics values that
// FormRestore asks for (screens, virtual screen, maximized window size) and 064's margins rule (frame borders,
// title bar) from Windows Forms' own screen data.
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using SolvaRen;

namespace SuppGlobalStandIn
{
    [Guid("54767931-977B-49DA-AAE9-A1A14EEFCD06"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CSysMetrics : _CSysMetrics
    {
        public int GetMetric(ref ESysMetric nIndex)
        {
            switch (nIndex)
            {
                case ESysMetric.SM_CXSCREEN: return Screen.PrimaryScreen.Bounds.Width;
                case ESysMetric.SM_CYSCREEN: return Screen.PrimaryScreen.Bounds.Height;
                case ESysMetric.SM_CMONITORS: return Screen.AllScreens.Length;
                case ESysMetric.SM_XVIRTUALSCREEN: return SystemInformation.VirtualScreen.Left;
                case ESysMetric.SM_YVIRTUALSCREEN: return SystemInformation.VirtualScreen.Top;
                case ESysMetric.SM_CXVIRTUALSCREEN: return SystemInformation.VirtualScreen.Width;
                case ESysMetric.SM_CYVIRTUALSCREEN: return SystemInformation.VirtualScreen.Height;
                case ESysMetric.SM_CXMAXIMIZED: return SystemInformation.PrimaryMonitorMaximizedWindowSize.Width;
                case ESysMetric.SM_CYMAXIMIZED: return SystemInformation.PrimaryMonitorMaximizedWindowSize.Height;
                case ESysMetric.SideBorder: return SystemInformation.FrameBorderSize.Width;
                case ESysMetric.BottomBorder: return SystemInformation.FrameBorderSize.Height;
                case ESysMetric.TitleBarHeight: return SystemInformation.CaptionHeight;
                default: throw new ArgumentException("No such metric: " + nIndex);
            }
        }
    }
}
