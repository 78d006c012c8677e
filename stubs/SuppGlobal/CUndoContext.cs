// Stand-in for the VS 2003 support library's undo context (SolvaRen.CUndoContextClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CUndoContext`. It groups the changes in one of the IDE's undo units.
using System.Runtime.InteropServices;
using EnvDTE;
using SolvaRen;

namespace SuppGlobalStandIn
{
    [Guid("85D1770E-6137-4F75-AB93-2F6209ECC5BD"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CUndoContext : _CUndoContext
    {
        private DTE dte;
        private bool open;

        public void Init(ref DTE dteMain)
        {
            dte = dteMain;
        }

        public void OpenContext(ref string Name, ref bool Strict)
        {
            dte.UndoContext.Open(Name, Strict);
            open = true;
        }

        public void SetAborted()
        {
            dte.UndoContext.SetAborted();
            open = false;
        }

        public void CloseContext()
        {
            if (open)
                dte.UndoContext.Close();
            open = false;
        }
    }
}
