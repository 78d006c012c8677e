// Stand-in for the 2K5 support library's help viewer (CyvaTor's CHtmlHelp, which CSuppGlobal.htmlhelp gives), which
// isn't rebuilt: ShowTopic hands on to CodeSMART 10's stand-in (stubs/DraraRen/CHtmlHelp.cs), which names the topic
// asked in a plain window. The members that no job calls throw NotImplementedException.
using System;
using CyvaTor;

namespace SuppLibrary2K5StandIn
{
    public sealed class CHtmlHelp : CyvaTor.CHtmlHelp
    {
        private readonly DraraRenStandIn.CHtmlHelp help = new DraraRenStandIn.CHtmlHelp();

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
