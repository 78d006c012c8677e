// Stand-in for CodeSMART 2008's (VS 2005/2008) dialogs COM component (AxCsDialogsNet2K5.CDialogsClass, declared in
// 022), which can't be had; ComStandIns (stubs/ole32) creates it for `New CDialogs` in 022's buffers command. It hands
// each call on to CodeSMART 10's stand-in (CDialogs.cs).
using System.Runtime.InteropServices;

namespace DialogsStandIn
{
    [Guid("C60D4459-00F2-454E-AD66-B02AEE778827"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CDialogs2K5 : AxCsDialogsNet2K5.CDialogs
    {
        private readonly CDialogs dialogs = new CDialogs();

        public void Init(EnvDTE.DTE DTEObject, CyvaTor.CAppSettings AppSettings_HKCU, DAO.Database DbCode) => dialogs.Init(DbCode);

        public void ShowMCPBuffers() => dialogs.ShowMCPBuffers();
    }
}
