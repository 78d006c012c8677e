// Stand-ins for the status, auto save and auto backup classes of the 2K5 tiny-tools COM component
// (AxCsTinyToolsNet2K5.CStatusClass, CAutoSaveClass, CAutoBackupClass, declared in 026) and for the connector's window
// creator (AxCsDummyWndNet2K5.Creator), which can't be had; ComStandIns (stubs/ole32) creates them for 022's start.
// Their callers only hand them the IDE and settings and start or stop them: no setting of the files turns an auto
// save or backup on, so none runs; the creator's window is the IDE's own here.
using System.Runtime.InteropServices;

namespace TinyTools2K5StandIn
{
    [Guid("4B3C28CC-D1E3-4929-84F5-C9661F936CDB"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CStatus : AxCsTinyToolsNet2K5.CStatus
    {
        private EnvDTE.DTE dte;

        public void Init(EnvDTE.DTE DTEObject) { dte = DTEObject; }
    }

    [Guid("72500C9D-130A-4ECE-A6A8-14F9C9C83F4A"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CAutoSave : AxCsTinyToolsNet2K5.CAutoSave
    {
        public void Init(EnvDTE.DTE DTEObject, CyvaTor.CAppSettings AppSettings_HKCU) { }

        public void Configure() { }

        public void StartIfNecessary() { }

        public void FullStop() { }
    }

    [Guid("300B7D0B-0385-42E2-8245-B862A96359BF"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CAutoBackup : AxCsTinyToolsNet2K5.CAutoBackup
    {
        public void Init(EnvDTE.DTE DTEObject, CyvaTor.CAppSettings AppSettings_HKCU) { }

        public void StartIfNecessary() { }

        public void FullStop() { }
    }

    [Guid("29FB02B3-D899-4690-8C30-A5A4E3D25D13"), ClassInterface(ClassInterfaceType.None)]
    public sealed class Creator : AxCsDummyWndNet2K5._Creator
    {
        public void GoForIt(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject) { }
    }
}
