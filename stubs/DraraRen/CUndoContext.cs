// Stand-in for the undo context of the product's support COM library (DraraRen.CUndoContextClass), which can't be
// had; ComStandIns (stubs/ole32) creates it for `new CUndoContext()`. It keeps whether it is open: OpenContext opens
// it, CloseContext closes it; like the stand-in IDE's own undo context, it has no undo.
using System.Runtime.InteropServices;
using DraraRen;

namespace DraraRenStandIn
{
    [Guid("C9C8C752-08D0-4ECA-9B50-02030237C9DF"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CUndoContext : _CUndoContext
    {
        public void Init(ref EnvDTE80.DTE2 dteMain) { }

        public void OpenContext(ref string Name, ref bool Strict) { IsOpen = true; }

        public void SetAborted() { }

        public void CloseContext() { IsOpen = false; }

        public bool IsOpen { get; private set; }
    }
}
