// Stand-ins for the auto save, auto backup and offline update classes of CodeSMART 10's tiny-tools COM component
// (AxCsTinyToolsNet10.CAutoSaveClass, CAutoBackupClass, COfflineUpdateClass, declared in 059), which can't be had;
// ComStandIns (stubs/ole32) creates them for 049's start and 059's CodeAutomation. Each hands its calls on to the 2K5
// stand-in (CAutoSave.cs, COfflineUpdate2K3.cs's copy over CodeSMART 10's settings): as there, no setting of the
// files turns an auto save, backup or timed update on, so none runs.
using System.Runtime.InteropServices;

namespace TinyTools2K5StandIn
{
    [Guid("9A4C2E17-3D85-4F60-B7E2-1C8D5F3A6B24"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CAutoSave10 : AxCsTinyToolsNet10.CAutoSave
    {
        private readonly CAutoSave save = new CAutoSave();

        public void Configure() => save.Configure();

        public void StartIfNecessary() => save.StartIfNecessary();

        public void FullStop() => save.FullStop();
    }

    [Guid("7E2D9B40-8C16-4B5A-A3F7-5D0C1E9B8A62"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CAutoBackup10 : AxCsTinyToolsNet10.CAutoBackup
    {
        private readonly CAutoBackup backup = new CAutoBackup();

        public void StartIfNecessary() => backup.StartIfNecessary();

        public void FullStop() => backup.FullStop();
    }

    [Guid("2F6B9C31-7A4D-4E85-B1C0-94D3E8A75F26"), ClassInterface(ClassInterfaceType.None)]
    public sealed class COfflineUpdate10 : AxCsTinyToolsNet10.COfflineUpdate
    {
        private DraraRen.CAppSettings settings;

        public void Init(EnvDTE80.DTE2 DTEObject, EnvDTE.AddIn AddinObject, DraraRen.CAppSettings AppSettings_HKCU, DraraRen.CAppSettings AppSettings_HKLM)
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
