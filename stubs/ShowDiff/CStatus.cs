// Stand-in for the tiny-tools component's CStatus (AxCsTinyToolsNet10.CStatusClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CStatus` in 049's keyboard events. Its caller only hands it the IDE
// (Init) and lets it go; it keeps the IDE and does nothing else.
using System.Runtime.InteropServices;
using AxCsTinyToolsNet10;

namespace ShowDiffStandIn
{
    [Guid("1D6B8F23-95A7-4C3E-B02D-7F4E6A1C5B93"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CStatus : _CStatus
    {
        private EnvDTE80.DTE2 dte;

        public void Init(EnvDTE80.DTE2 DTEObject)
        {
            dte = DTEObject;
        }
    }
}
