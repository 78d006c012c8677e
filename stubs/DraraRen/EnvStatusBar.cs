// Stand-in for the support library's status bar helper (DraraRen.CEnvStatusBarClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `new CEnvStatusBar()`. It shows its label and its progress (steps
// done of the maximum) on the IDE's status bar. EnvStatusBar2K3 stands in for the VS 2003 support library's
// (SolvaRen.CEnvStatusBarClass) and hands its calls on to it.
using System.Runtime.InteropServices;

namespace DraraRenStandIn
{
    /// <summary>
    /// DraraRen._CEnvStatusBar as the component sees it. Mono hands a component null for a ref interface argument
    /// declared [In, Out], as DraraRen's declaration has it; this one leaves the direction to the ref.
    /// </summary>
    [Guid("8FDBE0ED-C2A1-4ED8-BA58-A58699ECA225"), InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface _CEnvStatusBar
    {
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject, ref int Max, [MarshalAs(UnmanagedType.BStr)] ref string Label);
        void InitSimple([MarshalAs(UnmanagedType.Interface)] ref EnvDTE80.DTE2 DTEObject);
        void Increment(ref int Step, [MarshalAs(UnmanagedType.BStr)] ref string Label);
        void IncrementOnly(ref int Step);
        void SetText([MarshalAs(UnmanagedType.BStr)] ref string Text);
        void Clear();
    }

    [Guid("130CC02D-2297-49F6-8C0D-CC2C714CC74B"), ClassInterface(ClassInterfaceType.None)]
    public sealed class EnvStatusBar : _CEnvStatusBar
    {
        private EnvDTE.StatusBar statusBar;
        private int max, done;
        private string label = "";

        public void Init(ref EnvDTE80.DTE2 DTEObject, ref int Max, ref string Label)
        {
            statusBar = DTEObject.StatusBar;
            max = Max;
            done = 0;
            SetText(ref Label);
        }

        public void InitSimple(ref EnvDTE80.DTE2 DTEObject)
        {
            int none = 0;
            string empty = "";
            Init(ref DTEObject, ref none, ref empty);
        }

        public void Increment(ref int Step, ref string Label)
        {
            done += Step;
            SetText(ref Label);
        }

        public void IncrementOnly(ref int Step)
        {
            Increment(ref Step, ref label);
        }

        public void SetText(ref string Text)
        {
            label = Text;
            statusBar.Text = Text;
            if (max > 0)
                statusBar.Progress(true, Text, done < max ? done : max, max);
        }

        public void Clear()
        {
            statusBar.Progress(false, "", 0, 0);
            statusBar.Clear();
        }
    }

    /// <summary>
    /// SolvaRen._CEnvStatusBar as the component sees it, its ref interface argument without [In, Out] as above.
    /// </summary>
    [Guid("3862F943-9EB4-4BFF-9F71-EF9F4559DA05"), InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface _CEnvStatusBar2K3
    {
        void Init([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject, ref int Max, [MarshalAs(UnmanagedType.BStr)] ref string Label);
        void InitSimple([MarshalAs(UnmanagedType.Interface)] ref EnvDTE.DTE DTEObject);
        void Increment(ref int Step, [MarshalAs(UnmanagedType.BStr)] ref string Label);
        void IncrementOnly(ref int Step);
        void SetText([MarshalAs(UnmanagedType.BStr)] ref string Text);
        void Clear();
    }

    [Guid("3BCF5E23-A9DB-400F-941B-CD2FDA1DFBB1"), ClassInterface(ClassInterfaceType.None)]
    public sealed class EnvStatusBar2K3 : _CEnvStatusBar2K3
    {
        private readonly EnvStatusBar bar = new EnvStatusBar();

        public void Init(ref EnvDTE.DTE DTEObject, ref int Max, ref string Label)
        {
            var dte = (EnvDTE80.DTE2)DTEObject;
            bar.Init(ref dte, ref Max, ref Label);
        }

        public void InitSimple(ref EnvDTE.DTE DTEObject)
        {
            var dte = (EnvDTE80.DTE2)DTEObject;
            bar.InitSimple(ref dte);
        }

        public void Increment(ref int Step, ref string Label) => bar.Increment(ref Step, ref Label);
        public void IncrementOnly(ref int Step) => bar.IncrementOnly(ref Step);
        public void SetText(ref string Text) => bar.SetText(ref Text);
        public void Clear() => bar.Clear();
    }
}
