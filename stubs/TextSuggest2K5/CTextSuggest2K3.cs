// Stand-in for the VS 2003 edition's text suggest COM component (AxCsTextSuggestNet2K3.CTextSuggestClass, declared
// in 090), which can't be had; ComStandIns (stubs/ole32) creates it for 090's SubsystemTextSuggest, which 016's
// keyboard hook hands each key typed in a code document. A key that ends an AutoText alias (ProcessKey given the
// alias and its body) shows the body in the 2K5 edition's AutoText tip window (CAutoText.cs), unless the HKCU
// setting TextSuggest\EnableTextSuggestList is 0; any other key, Hide and Shutdown take the tip away. No suggestion
// list is made (Visible is False), so the hook expands the alias itself on its keys. ShowManager
// shows the SmartComplete manager window (ManagerWindows.cs), whose OK saves that setting.
using System;
using System.Runtime.InteropServices;

namespace TextSuggest2K5StandIn
{
    [Guid("6F3A8C05-D1E2-47B9-A0C4-85E9B7D21F6C"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CTextSuggest2K3 : AxCsTextSuggestNet2K3.CTextSuggest
    {
        private readonly CAutoText tip = new CAutoText();
        private bool enabled;
        private SolvaRen.CAppSettings settings;

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject, SolvaRen.CAppSettings AppSettings_HKCU, SolvaRen.CAppSettings AppSettings_HKLM, DAO.Database PersDBObject)
        {
            string section = "TextSuggest", key = "EnableTextSuggestList";
            object defaultValue = 1;
            enabled = Convert.ToString(AppSettings_HKCU.GetSetting(ref section, ref key, ref defaultValue)) != "0";
            tip.Init(DTEObject);
            settings = AppSettings_HKCU;
        }

        public void ShowManager()
        {
            ManagerWindows.ShowSmartCompleteManager(enabled, on =>
            {
                string section = "TextSuggest", key = "EnableTextSuggestList";
                object value = on ? 1 : 0;
                settings.SaveSetting(ref section, ref key, ref value);
                enabled = on;
            });
        }

        public void ProcessKey(ref short KeyCode, ref short Shift, string AutoTextAlias, string AutoTextBody)
        {
            if (enabled && !string.IsNullOrEmpty(AutoTextBody))
                tip.ShowTipWindow(AutoTextBody, "0" + AutoTextAlias, 0);
            else
                tip.HideTipWindow();
        }

        // Visible tells whether the suggestion list, which takes the keys (016's hook then hands them here), is up: none
        // is made here; the AutoText tip takes no keys.
        public bool Visible => false;

        public void Hide() => tip.HideTipWindow();

        public void CodeWindowMessageEx(int MsgVal, int wParam, int lParam, ref int lplRetVal, ref int msghkHwnd)
        {
        }

        public void Shutdown() => tip.Shutdown();
    }
}
