// Stand-in for the support library's status bar progress helper (DraraRen.CEnvStatusBarClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `new CEnvStatusBarClass()`. It shows its label and progress on the IDE's
// status bar: Init sets the total, Increment moves on by a step with a new label, Clear ends the progress.
using System.Runtime.InteropServices;
using DraraRen;

namespace DraraRenStandIn
{
    [Guid("130CC02D-2297-49F6-8C0D-CC2C714CC74B"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CEnvStatusBar : _CEnvStatusBar
    {
        private EnvDTE.StatusBar statusBar;
        private int max;
        private int done;

        public void Init(ref EnvDTE80.DTE2 DTEObject, ref int Max, ref string Label)
        {
            statusBar = DTEObject.StatusBar;
            max = Max;
            done = 0;
            statusBar.Progress(true, Label, done, max);
        }

        public void Increment(ref int Step, ref string Label)
        {
            done += Step;
            statusBar.Progress(true, Label, done, max);
        }

        public void Clear()
        {
            statusBar.Progress(false);
            statusBar.Clear();
        }

        public void InitSimple(ref EnvDTE80.DTE2 DTEObject) { throw new System.NotImplementedException(); }
        public void IncrementOnly(ref int Step) { throw new System.NotImplementedException(); }
        public void SetText(ref string Text) { throw new System.NotImplementedException(); }
    }
}
