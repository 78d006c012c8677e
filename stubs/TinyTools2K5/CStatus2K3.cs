// Stand-in for the VS 2003 tiny-tools component's CStatus (AxCsTinyToolsNet2K3.CStatusClass, declared in 017), which
// can't be had; ComStandIns (stubs/ole32) creates it for `New CStatus` in 016's keyboard events. As CodeSMART 10's
// (stubs/ShowDiff): its caller only hands it the IDE (Init) and lets it go; it keeps the IDE and does nothing else.
using System.Runtime.InteropServices;
using AxCsTinyToolsNet2K3;

namespace TinyTools2K5StandIn
{
    [Guid("CD5FFAF8-685B-4A75-8A2F-F37BF46A3BEF"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CStatus2K3 : _CStatus
    {
        private EnvDTE.DTE dte;

        public void Init(EnvDTE.DTE DTEObject)
        {
            dte = DTEObject;
        }
    }
}
