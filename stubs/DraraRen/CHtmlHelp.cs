// Stand-in for the support library's help viewer (DraraRen's CHtmlHelp, which CSuppGlobal.htmlhelp gives), a host
// program that isn't rebuilt here, and whose help file isn't in the repository: ShowTopic names the topic asked in a
// plain window instead of showing it. The 2K5 and VS 2003 viewers (stubs/SuppLibrary2K5, stubs/SuppGlobal) hand on to
// it. The members that no job calls throw NotImplementedException.
using System;
using System.Windows.Forms;
using DraraRen;

namespace DraraRenStandIn
{
    public sealed class CHtmlHelp : DraraRen.CHtmlHelp
    {
        public void ShowTopic(ref string Topic)
        {
            MessageBox.Show("The help viewer isn't installed here. Topic asked: " + Topic, "CodeSMART Online Documentation");
        }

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
