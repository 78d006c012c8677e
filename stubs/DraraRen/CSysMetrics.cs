// Stand-in for the support library's system metrics (DraraRen.CSysMetricsClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `new CSysMetricsClass()`. GetMetric answers the metrics (ESysMetric, numbered as the
// Win32 SM_* indices) that Windows Forms' SystemInformation reports; it throws NotImplementedException for others.
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using DraraRen;

namespace DraraRenStandIn
{
    [Guid("69D91D6A-C68D-4FC0-99A5-6EF6C848F73F"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CSysMetrics : _CSysMetrics
    {
        public int GetMetric(ref ESysMetric nIndex)
        {
            switch (nIndex)
            {
                case ESysMetric.eSysMetric_Monitors: return SystemInformation.MonitorCount;
                case ESysMetric.eSysMetric_VirtualScreenLeft: return SystemInformation.VirtualScreen.Left;
                case ESysMetric.eSysMetric_VirtualScreenTop: return SystemInformation.VirtualScreen.Top;
                case ESysMetric.eSysMetric_VirtualScreenWidth: return SystemInformation.VirtualScreen.Width;
                case ESysMetric.eSysMetric_VirtualScreenHeight: return SystemInformation.VirtualScreen.Height;
                case ESysMetric.eSysMetric_BorderWidth: return SystemInformation.BorderSize.Width;
                case ESysMetric.eSysMetric_BorderHeight: return SystemInformation.BorderSize.Height;
                case ESysMetric.eSysMetric_CaptionHeight: return SystemInformation.CaptionHeight;
                case ESysMetric.eSysMetric_FrameWidth: return SystemInformation.FrameBorderSize.Width;
                case ESysMetric.eSysMetric_FrameHeight: return SystemInformation.FrameBorderSize.Height;
                default: throw new NotImplementedException(nIndex.ToString());
            }
        }
    }
}
