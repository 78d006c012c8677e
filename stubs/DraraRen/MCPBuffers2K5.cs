// Stand-in for the 2K5 support library's copy-and-paste buffers (CyvaTor.CMCPBuffersClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New CMCPBuffers` in 022. It hands each call on to the stand-in of
// CodeSMART 10's buffers (MCPBuffers.cs), which keeps the text in the code database's table MCPBuffers.
using System.Runtime.InteropServices;

namespace DraraRenStandIn
{
    [Guid("1FAF8492-5198-4D5C-8C80-2D85972BDC9B"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CMCPBuffers2K5 : CyvaTor.CMCPBuffers
    {
        private readonly CMCPBuffers buffers = new CMCPBuffers();

        public string GetMCPBuffer(ref DAO.Database gDbCode, ref short Index) => buffers.GetMCPBuffer(ref gDbCode, ref Index);

        public object LetMCPBuffer(ref DAO.Database gDbCode, ref short Index, ref string Code) => buffers.LetMCPBuffer(ref gDbCode, ref Index, ref Code);
    }
}
