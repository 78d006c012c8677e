// Stand-in for the VS 2003 support library's copy-and-paste buffers (SolvaRen.CMCPBuffersClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CMCPBuffers` in 016. It hands each call on to the stand-in of
// CodeSMART 10's buffers (MCPBuffers.cs), which keeps the text in the code database's table MCPBuffers.
using System.Runtime.InteropServices;

namespace DraraRenStandIn
{
    [Guid("88478582-C760-4974-AEF6-DA0B4ED48DB1"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CMCPBuffers2K3 : SolvaRen.CMCPBuffers
    {
        private readonly CMCPBuffers buffers = new CMCPBuffers();

        public string GetMCPBuffer(ref DAO.Database gDbCode, ref short Index) => buffers.GetMCPBuffer(ref gDbCode, ref Index);

        public object LetMCPBuffer(ref DAO.Database gDbCode, ref short Index, ref string Code) => buffers.LetMCPBuffer(ref gDbCode, ref Index, ref Code);
    }
}
