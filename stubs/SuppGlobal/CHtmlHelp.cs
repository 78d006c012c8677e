// Stand-in for the VS 2003 support library's help viewer (SolvaRen's CHtmlHelp, which CSuppGlobal.htmlhelp gives),
// which isn't rebuilt: ShowTopic hands on to the 2K5 stand-in (stubs/SuppLibrary2K5/CHtmlHelp.cs), which names the
// topic asked in a plain window. The members that no job calls throw NotImplementedException.
using System;
using SolvaRen;

namespace SuppGlobalStandIn
{
    public sealed class CHtmlHelp : SolvaRen.CHtmlHelp
    {
        private readonly SuppLibrary2K5StandIn.CHtmlHelp help = new SuppLibrary2K5StandIn.CHtmlHelp();

        public void ShowTopic(ref string Topic) => help.ShowTopic(ref Topic);

        void _CHtmlHelp.Init(ref string FileName) => throw new NotImplementedException();
        void _CHtmlHelp.set_CallerHWnd(ref int p0) => throw new NotImplementedException();
        int _CHtmlHelp.get_CallerHWnd() => throw new NotImplementedException();
        void _CHtmlHelp.set_FileName(ref string p0) => throw new NotImplementedException();
        string _CHtmlHelp.get_FileName() => throw new NotImplementedException();
        void _CHtmlHelp.set_WindowName(ref string p0) => throw new NotImplementedException();
        string _CHtmlHelp.get_WindowName() => throw new NotImplementedException();
        void _CHtmlHelp.ShowContents() => throw new NotImplementedException();
        void _CHtmlHelp.ShowIndex() => throw new NotImplementedException();
        void _CHtmlHelp.Shutdown() => throw new NotImplementedException();
    }
}
