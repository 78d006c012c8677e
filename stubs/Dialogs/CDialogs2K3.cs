// Stand-in for CodeSMART 2008's (VS 2003) dialogs COM component (AxCsDialogsNet2K3.CDialogsClass, declared in 016),
// which can't be had; ComStandIns (stubs/ole32) creates it for `New CDialogs` in 016's buffers commands. It hands each
// call on to CodeSMART 10's stand-in (CDialogs.cs).
using System.Runtime.InteropServices;

namespace DialogsStandIn
{
    [Guid("1906A3BE-BF22-49E0-B16D-07CD63504621"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CDialogs2K3 : AxCsDialogsNet2K3.CDialogs
    {
        private readonly CDialogs dialogs = new CDialogs();

        public void Init(EnvDTE.DTE DTEObject, SolvaRen.CAppSettings AppSettings_HKCU, DAO.Database DbCode) => dialogs.Init(DbCode);

        public void ShowMCPBuffers() => dialogs.ShowMCPBuffers();
    }
}
