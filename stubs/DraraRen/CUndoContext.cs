// Stand-in for the support library's undo context (DraraRen.CUndoContextClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `New CUndoContext`.
using System;
using DraraRen;

namespace DraraRenStandIn
{
    /// <summary>One undo unit over the IDE's undo context: it opens one unless one is open already, and closes its own.</summary>
    [System.Runtime.InteropServices.Guid("C9C8C752-08D0-4ECA-9B50-02030237C9DF"), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class CUndoContext : _CUndoContext
    {
        private EnvDTE80.DTE2 dte;

        public bool IsOpen { get; private set; }

        public void Init(ref EnvDTE80.DTE2 dteMain)
        {
            dte = dteMain;
        }

        public void OpenContext(ref string Name, ref bool Strict)
        {
            if (dte.UndoContext.IsOpen)
                return;
            dte.UndoContext.Open(Name, Strict);
            IsOpen = true;
        }

        public void CloseContext()
        {
            if (IsOpen)
                dte.UndoContext.Close();
            IsOpen = false;
        }

        public void SetAborted()
        {
            throw new NotImplementedException();
        }
    }
}
