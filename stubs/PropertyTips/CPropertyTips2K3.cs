// Stand-in for the VS 2003 edition's property tips window (BrireRex.CPropertyTipsClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CPropertyTips` in 016's FormPropertyTipsHook. It is CodeSMART 10's
// (CPropertyTips.cs) under the VS 2003 interface, whose settings are the VS 2003 support library's.
using System.Runtime.InteropServices;
using BrireRex;

namespace PropertyTipsStandIn
{
    [Guid("9439FFAF-8D87-4F57-BA70-F5F76375239E"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CPropertyTips2K3 : _CPropertyTips, __CPropertyTips_Event
    {
        private readonly CPropertyTips tips = new CPropertyTips();

        public event __CPropertyTips_OnTimerEventHandler OnTimer;
        public event __CPropertyTips_CloseOnTimerEventHandler CloseOnTimer;

        public CPropertyTips2K3()
        {
            tips.OnTimer += () => OnTimer?.Invoke();
            tips.CloseOnTimer += () => CloseOnTimer?.Invoke();
        }

        public void Init(ref SolvaRen.CAppSettings AppSettingsObject, ref EnvDTE.DTE VBEObject, ref int hMainWnd)
        {
            string section = "PropertyTips", key = "CloseInterval";
            object seconds = 5;
            tips.SetCloseInterval(AppSettingsObject.GetSetting(ref section, ref key, ref seconds));
        }

        public bool Visible() => tips.Visible();
        public void Shutdown() => tips.Shutdown();
        public void RemoveItems() => tips.RemoveItems();
        public void AddItem(ref string String1, ref string String2) => tips.AddItem(ref String1, ref String2);
        public void ShowTipWindow(ref int X, ref int Y) => tips.ShowTipWindow(ref X, ref Y);
        public void HideTipWindow() => tips.HideTipWindow();
        public void StartTimer() => tips.StartTimer();
        public void StopTimer() => tips.StopTimer();
        public void SetTimerInterval(ref int iInterval) => tips.SetTimerInterval(ref iInterval);
    }
}
