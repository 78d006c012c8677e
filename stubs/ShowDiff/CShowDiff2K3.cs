// Stand-in for the differences viewer of the VS 2003 edition's tiny-tools COM component
// (AxCsTinyToolsNet2K3.CShowDiffClass, declared in 090), which can't be had; ComStandIns (stubs/ole32) creates it for
// `New CShowDiff`. It hands its calls on to CodeSMART 10's stand-in (CShowDiff.cs).
using System.Runtime.InteropServices;
using AxCsTinyToolsNet2K3;

namespace ShowDiffStandIn
{
    [Guid("A4E27D18-93C5-4B6F-8E01-C7D5F2A9B364"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CShowDiff2K3 : _CShowDiff
    {
        private readonly CShowDiff viewer = new CShowDiff();

        public void Init(EnvDTE.DTE DTEObject, SolvaRen.CAppSettings AppSettings_HKCU)
        {
            viewer.Init((EnvDTE80.DTE2)DTEObject, null);
        }

        public void Shutdown()
        {
            viewer.Shutdown();
        }
    }
}
