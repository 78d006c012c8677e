// Stand-in for the differences viewer of the 2K5 edition's tiny-tools COM component
// (AxCsTinyToolsNet2K5.CShowDiffClass, declared in 048), which can't be had; ComStandIns (stubs/ole32) creates it for
// `New CShowDiff`. It hands its calls on to CodeSMART 10's stand-in (CShowDiff.cs).
using System.Runtime.InteropServices;
using AxCsTinyToolsNet2K5;

namespace ShowDiffStandIn
{
    [Guid("991F3871-3B66-491E-AD60-CE4614F9C9D9"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CShowDiff2K5 : _CShowDiff
    {
        private readonly CShowDiff viewer = new CShowDiff();

        public void Init(EnvDTE.DTE DTEObject, CyvaTor.CAppSettings AppSettings_HKCU)
        {
            viewer.Init((EnvDTE80.DTE2)DTEObject, null);
        }

        public void Shutdown()
        {
            viewer.Shutdown();
        }
    }
}
