// Stand-in for the 2K5 edition's property tips window (EvmeTia.CPropertyTipsClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `New CPropertyTips` in 048's PropertyTips. It is CodeSMART 10's (CPropertyTips.cs)
// under the 2K5 interface, whose settings are the 2K5 support library's.
using System.Runtime.InteropServices;
using EvmeTia;

namespace PropertyTipsStandIn
{
    [Guid("ACE0BE7A-4D03-4A45-BC28-46A9F1DD8571"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CPropertyTips2K5 : _CPropertyTips, __CPropertyTips_Event
    {
        private readonly CPropertyTips tips = new CPropertyTips();

        public event __CPropertyTips_OnTimerEventHandler OnTimer;
        public event __CPropertyTips_CloseOnTimerEventHandler CloseOnTimer;

        public CPropertyTips2K5()
        {
            tips.OnTimer += () => OnTimer?.Invoke();
            tips.CloseOnTimer += () => CloseOnTimer?.Invoke();
        }

        public void Init(ref CyvaTor.CAppSettings AppSettingsObject, ref EnvDTE.DTE VBEObject, ref int hMainWnd)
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
