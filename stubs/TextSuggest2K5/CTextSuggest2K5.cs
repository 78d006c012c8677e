// Stand-in for the 2K5 edition's SmartComplete manager COM component (AxCsTextSuggestNet2K5.CTextSuggestClass,
// declared in 048), which can't be had; ComStandIns (stubs/ole32) creates it for 048's SubsystemTextSuggest, which
// 022's CodeManagers.ShowTextSuggestManager initialises and shows. ShowManager shows the SmartComplete manager window
// (ManagerWindows.cs), whose OK saves HKCU TextSuggest\EnableTextSuggestList; EnableSettingChanged tells whether it
// did, so that the keyboard hook reads the setting again.
using System;
using System.Runtime.InteropServices;

namespace TextSuggest2K5StandIn
{
    [Guid("B8FC648B-ADCE-43C6-8D7C-BA9B2B84BCEA"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CTextSuggest2K5 : AxCsTextSuggestNet2K5.CTextSuggest
    {
        private CyvaTor.CAppSettings settings;
        private bool changed;

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject, CyvaTor.CAppSettings AppSettings_HKCU, CyvaTor.CAppSettings AppSettings_HKLM, DAO.Database PersDBObject)
        {
            settings = AppSettings_HKCU;
            changed = false;
        }

        public void ShowManager()
        {
            string section = "TextSuggest", key = "EnableTextSuggestList";
            object defaultValue = 1;
            bool enabled = Convert.ToString(settings.GetSetting(ref section, ref key, ref defaultValue)) != "0";
            changed = ManagerWindows.ShowSmartCompleteManager(enabled, on =>
            {
                object value = on ? 1 : 0;
                settings.SaveSetting(ref section, ref key, ref value);
            });
        }

        public bool EnableSettingChanged => changed;
    }
}
