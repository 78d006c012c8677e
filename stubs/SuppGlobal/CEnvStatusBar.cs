// Stand-in for the VS 2003 support library's status bar helper (SolvaRen.CEnvStatusBarClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `new CEnvStatusBar()`. It is DraraRen's (stubs/DraraRen/EnvStatusBar.cs)
// over the 2K3 IDE object: the label and the progress (steps done of the maximum) on the IDE's status bar.
using System;
using System.Runtime.InteropServices;

namespace SuppGlobalStandIn
{
    /// <summary>
    /// SolvaRen._CEnvStatusBar as the component sees it, with the ref arguments' direction left to the ref (Mono hands
    /// a component null for a ref interface argument declared [In, Out]).
    /// </summary>
    [Guid("3862F943-9EB4-4BFF-9F71-EF9F4559DA05"), InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface _CEnvStatusBar
    {
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, ref int Max, [MarshalAs(UnmanagedType.BStr)] ref string Label);
        void InitSimple([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject);
        void Increment(ref int Step, [MarshalAs(UnmanagedType.BStr)] ref string Label);
        void IncrementOnly(ref int Step);
        void SetText([MarshalAs(UnmanagedType.BStr)] ref string Text);
        void Clear();
    }

    [Guid("3BCF5E23-A9DB-400F-941B-CD2FDA1DFBB1"), ClassInterface(ClassInterfaceType.None)]
    public sealed class EnvStatusBar : _CEnvStatusBar
    {
        private readonly DraraRenStandIn.EnvStatusBar bar = new DraraRenStandIn.EnvStatusBar();

        public void Init(ref EnvDTE.DTE DTEObject, ref int Max, ref string Label)
        {
            EnvDTE80.DTE2 dte = (EnvDTE80.DTE2)DTEObject;
            bar.Init(ref dte, ref Max, ref Label);
        }

        public void Increment(ref int Step, ref string Label) => bar.Increment(ref Step, ref Label);
        public void Clear() => bar.Clear();
        public void InitSimple(ref EnvDTE.DTE DTEObject) { throw new NotImplementedException(); }
        public void IncrementOnly(ref int Step) { throw new NotImplementedException(); }
        public void SetText(ref string Text) { throw new NotImplementedException(); }
    }
}
