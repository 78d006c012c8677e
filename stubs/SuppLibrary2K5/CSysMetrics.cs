// Stand-in for the 2K5 support library's system metrics object (CyvaTor.CSysMetricsClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CSysMetrics`. GetMetric answers the GetSystemMetrics values that 026's
// FormRestore and 057's dialog position pane ask for (screens, virtual screen, maximized window size) and the frame
// borders and caption height of 024's margins rule (DraraRen's values) from Windows Forms' own screen data, as the
// VS 2003 stand-in (stubs/SuppGlobal) does.
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using CyvaTor;

namespace SuppLibrary2K5StandIn
{
    [Guid("2693B1A8-E773-48F2-BD38-F24595E407B2"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CSysMetrics : CyvaTor.CSysMetrics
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
                case ESysMetric.SM_CYMAXIMIZED: return SystemInformation.PrimaryMonitorMaximizedWindowSize.Height;
                case ESysMetric.eFrameBorderW: return SystemInformation.FrameBorderSize.Width;
                case ESysMetric.eFrameBorderH: return SystemInformation.FrameBorderSize.Height;
                case ESysMetric.eCaptionBarH: return SystemInformation.CaptionHeight;
                default: throw new ArgumentException("No such metric: " + nIndex);
            }
        }
    }
}
