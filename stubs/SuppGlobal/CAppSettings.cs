// Stand-in for the VS 2003 support library's settings store (SolvaRen.CAppSettingsClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `new SolvaRen.CAppSettings()`. As DraraRen's (stubs/DraraRen): a
// setting is a value named Key in the registry key RootKey\MainBranch\CompanyName\AppName\Section (Mono keeps
// its registry in files); GetSetting answers Default where the value is missing. LastApiError is not called.
using System;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using SolvaRen;

namespace SuppGlobalStandIn
{
    [Guid("6A403F49-9D91-4375-975D-215EFB8E4D12"), ClassInterface(ClassInterfaceType.None)]
    public sealed class AppSettings : SolvaRen.CAppSettings
    {
        public ESettingsRoot RootKey { get; set; } = ESettingsRoot.HKEY_CURRENT_USER;
        public string MainBranch { get; set; } = "Software";
        public string CompanyName { get; set; } = "";
        public string AppName { get; set; } = "";
        public int LastApiError { get { throw new NotImplementedException(); } }

        public void Init(ref string CompanyName, ref string AppName)
        {
            this.CompanyName = CompanyName;
            this.AppName = AppName;
        }

        public object GetSetting(ref string Section, ref string Key, ref object Default)
        {
            using (RegistryKey key = Root().OpenSubKey(Path(Section)))
                return key?.GetValue(Key) ?? Default;
        }

        public void SaveSetting(ref string Section, ref string Key, ref object Setting)
        {
            using (RegistryKey key = Root().CreateSubKey(Path(Section)))
                key.SetValue(Key, Setting ?? "");
        }

        private RegistryKey Root()
        {
            return RootKey == ESettingsRoot.HKEY_CURRENT_USER ? Registry.CurrentUser : Registry.LocalMachine;
        }

        private string Path(string section)
        {
            return string.Join("\\", new[] { MainBranch, CompanyName, AppName, section }).Trim('\\');
        }
    }
}
