// Stand-in for the 2K5 support library's splash window (CyvaTor.CSplashClass), which can't be had; ComStandIns
// (stubs/ole32) creates it for `New CSplash` in 022's command bar setup. It keeps the step count and the text of
// the last step (Init, Inc) and shows no window.
using System.Runtime.InteropServices;

namespace SuppLibrary2K5StandIn
{
    [Guid("E204067D-90E5-479F-9F7E-EADE80E73BAB"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CSplash : CyvaTor.CSplash
    {
        public int Steps { get; private set; }
        public string Text { get; private set; } = "";

        public void Init(int StepCount, int ErrorCode) { Steps = StepCount; }

        public void Shutdown() { }

        public void Show() { }

        public void CloseIt() { }

        public void Inc(string Text, short Step) { this.Text = Text; }
    }
}
