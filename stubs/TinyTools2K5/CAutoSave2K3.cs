// Stand-ins for the auto save and auto backup classes of the VS 2003 tiny-tools COM component
// (AxCsTinyToolsNet2K3.CAutoSaveClass, CAutoBackupClass, declared in 017), which can't be had; ComStandIns (stubs/ole32)
// creates them for 016's start. Each hands its calls on to the 2K5 stand-in (CAutoSave.cs), which is handed no
// settings: as there, no setting of the files turns an auto save or backup on, so none runs.
using System.Runtime.InteropServices;

namespace TinyTools2K5StandIn
{
    [Guid("A83969B5-25A6-47E6-BFF2-B4059FB08E9D"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CAutoSave2K3 : AxCsTinyToolsNet2K3.CAutoSave
    {
        private readonly CAutoSave save = new CAutoSave();

        public void Init(EnvDTE.DTE DTEObject, SolvaRen.CAppSettings AppSettings_HKCU) => save.Init(DTEObject, null);

        public void Configure() => save.Configure();

        public void StartIfNecessary() => save.StartIfNecessary();

        public void FullStop() => save.FullStop();
    }

    [Guid("EE621BE9-4E1C-4E22-855E-6BDDCA8A6B20"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CAutoBackup2K3 : AxCsTinyToolsNet2K3.CAutoBackup
    {
        private readonly CAutoBackup backup = new CAutoBackup();

        public void Init(EnvDTE.DTE DTEObject, SolvaRen.CAppSettings AppSettings_HKCU) => backup.Init(DTEObject, null);

        public void StartIfNecessary() => backup.StartIfNecessary();

        public void FullStop() => backup.FullStop();
    }
}
