// Stand-in for the VS 2003 support library's status bar progress (SolvaRen.CEnvStatusBarClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New SolvaRen.CEnvStatusBarClass`. The 2K5 library's stand-in does the work:
// the IDE's status bar shows the text and the progress. The members that no job calls throw NotImplementedException.
using System;
using System.Runtime.InteropServices;
using EnvDTE;
using SolvaRen;

namespace SuppGlobalStandIn
{
    [Guid("3BCF5E23-A9DB-400F-941B-CD2FDA1DFBB1"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CEnvStatusBar : _CEnvStatusBar
    {
        private readonly SuppLibrary2K5StandIn.CEnvStatusBar bar = new SuppLibrary2K5StandIn.CEnvStatusBar();

        public void Init(ref DTE DTEObject, ref int Max, ref string Label) => bar.Init(ref DTEObject, ref Max, ref Label);

        public void SetText(ref string Text) => bar.SetText(ref Text);

        public void Clear() => bar.Clear();

        public void InitSimple(ref DTE DTEObject) => throw new NotImplementedException();
        public void Increment(ref int Step, ref string Label) => throw new NotImplementedException();
        public void IncrementOnly(ref int Step) => throw new NotImplementedException();
    }
}
