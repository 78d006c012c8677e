// Stand-in for the VS 2003 support library's settings store (SolvaRen.CAppSettingsClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `new SolvaRen.CAppSettings()`. As DraraRen's (stubs/DraraRen): a
// setting is a value named Key in the registry key RootKey\MainBranch\CompanyName\AppName\Section (Mono keeps
// its registry in files); GetSetting answers Default where the value is missing; LastApiError is the Win32 error
// of the last registry call that failed since the last one that succeeded (0 after a success).
using System;
using System.Runtime.InteropServices;
using System.Security;
using Microsoft.Win32;
using SolvaRen;

namespace SuppGlobalStandIn
{
    [Guid("6A403F49-9D91-4375-975D-215EFB8E4D12"), ClassInterface(ClassInterfaceType.None)]
    public sealed class AppSettings : SolvaRen.CAppSettings
    {
        private const int ERROR_ACCESS_DENIED = 5;

        public ESettingsRoot RootKey { get; set; } = ESettingsRoot.HKEY_CURRENT_USER;
        public string MainBranch { get; set; } = "Software";
        public string CompanyName { get; set; } = "";
        public string AppName { get; set; } = "";
        public int LastApiError { get; private set; }

        public void Init(ref string CompanyName, ref string AppName)
        {
            this.CompanyName = CompanyName;
            this.AppName = AppName;
        }

        public object GetSetting(ref string Section, ref string Key, ref object Default)
        {
            string section = Section, name = Key;
            object value = Call(() => { using (RegistryKey key = Root().OpenSubKey(Path(section))) return key?.GetValue(name); });
            return value ?? Default;
        }

        public void SaveSetting(ref string Section, ref string Key, ref object Setting)
        {
            string section = Section, name = Key;
            object setting = Setting;
            Call(() => { using (RegistryKey key = Root().CreateSubKey(Path(section))) key.SetValue(name, setting ?? ""); return null; });
        }

        private RegistryKey Root()
        {
            return RootKey == ESettingsRoot.HKEY_CURRENT_USER ? Registry.CurrentUser : Registry.LocalMachine;
        }

        private string Path(string section)
        {
            return string.Join("\\", new[] { MainBranch, CompanyName, AppName, section }).Trim('\\');
        }

        private object Call(Func<object> registryCall)
        {
            try
            {
                object result = registryCall();
                LastApiError = 0;
                return result;
            }
            catch (Exception e) when (e is SecurityException || e is UnauthorizedAccessException || e is System.IO.IOException)
            {
                LastApiError = e is System.IO.IOException ? Marshal.GetHRForException(e) & 0xFFFF : ERROR_ACCESS_DENIED;
                return null;
            }
        }
    }
}
