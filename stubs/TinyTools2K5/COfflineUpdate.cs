// Stand-in for the offline update of the 2K5 tiny-tools COM component (AxCsTinyToolsNet2K5.COfflineUpdateClass,
// declared in 026), created by 026's CodeAutomation.UpdateOfflineDatabases (the Options dialog's Update now): the VS 2003
// stand-in's copy (COfflineUpdate2K3.cs) over the 2K5 settings. The timed update that 022's start asks for
// (StartIfNecessary, FullStop) isn't run: no setting of the files gives it a time.
using System;
using System.Runtime.InteropServices;

namespace TinyTools2K5StandIn
{
    [Guid("50866D55-C0EE-4697-BF50-EE3650718915"), ClassInterface(ClassInterfaceType.None)]
    public sealed class COfflineUpdate : AxCsTinyToolsNet2K5.COfflineUpdate
    {
        private CyvaTor.CAppSettings settings;

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddinObject, CyvaTor.CAppSettings AppSettings_HKCU, CyvaTor.CAppSettings AppSettings_HKLM)
        {
            settings = AppSettings_HKCU;
        }

        public void UpdateOfflineDatabases()
        {
            COfflineUpdate2K3.Update((section, key) => { object empty = ""; return settings.GetSetting(ref section, ref key, ref empty); });
        }

        public void StartIfNecessary() { }

        public void FullStop() { }
    }
}
