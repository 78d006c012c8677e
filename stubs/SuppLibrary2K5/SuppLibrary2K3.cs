// Stand-ins for the VS 2003 edition's support library classes that its error handling's bulk runs (078) create
// (SolvaRen.CUndoContextClass, CEnvStatusBarClass, COutputPaneClass, COpenDocumentsClass and CParamParserClass) and
// the designer analyzer (064) creates (the status bar), which can't be had; ComStandIns (stubs/ole32) creates them.
// Their members are the 2K5 library's, in the same form, so each is the 2K5 stand-in under the VS 2003 class's CLSID.
using System.Runtime.InteropServices;

namespace SuppLibrary2K5StandIn
{
    [Guid("85D1770E-6137-4F75-AB93-2F6209ECC5BD"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CUndoContext2K3 : CUndoContext, SolvaRen.CUndoContext
    {
    }

    [Guid("3BCF5E23-A9DB-400F-941B-CD2FDA1DFBB1"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CEnvStatusBar2K3 : CEnvStatusBar, SolvaRen.CEnvStatusBar
    {
    }

    [Guid("EF2138D4-072E-497C-84AC-380687A9DC75"), ClassInterface(ClassInterfaceType.None)]
    public sealed class COutputPane2K3 : COutputPane, SolvaRen.COutputPane
    {
    }

    [Guid("91BC2F55-2463-45A5-A39C-86B6F0811928"), ClassInterface(ClassInterfaceType.None)]
    public sealed class COpenDocuments2K3 : COpenDocuments, SolvaRen.COpenDocuments
    {
    }

    [Guid("A82F6C19-E4D5-4B37-9C01-3E6B7D58F2A4"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CParamParser2K3 : CParamParser, SolvaRen.CParamParser
    {
    }
}
