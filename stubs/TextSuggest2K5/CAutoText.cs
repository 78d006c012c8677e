// Stand-in for the AutoText tip window of the 2K5 edition's text suggest COM component
// (LordeRiaTextSuggestNet2K5.CAutoTextClass, declared in 048), which can't be had; ComStandIns (stubs/ole32) creates
// it for `New CAutoText`. ShowTipWindow shows the AutoText item's body in a small window without taking the focus,
// with the key that expands the word (LastWord comes as "1" or "0" for Shift+Tab or Tab, then the word);
// HideTipWindow hides it and Shutdown closes it. The code window's messages, and the events by which the
// component's window asks for the manager or for the highlights to go, have nothing to act on here.
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using LordeRiaTextSuggestNet2K5;

namespace TextSuggest2K5StandIn
{
    [Guid("BF44A02E-5231-4BF4-8148-7556B043CB8B"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CAutoText : _CAutoText, __CAutoText_Event
    {
        private Form window;

        public event __CAutoText_HideHighlightingEventHandler HideHighlighting { add { } remove { } }
        public event __CAutoText_ShowAutoTextManagerEventHandler ShowAutoTextManager { add { } remove { } }

        public void Init(EnvDTE.DTE DTEObject)
        {
        }

        public void ShowTipWindow(string TipText, string LastWord, int CodeWindowHandle)
        {
            if (window == null)
            {
                window = new Form { Name = "AutoTextTip", FormBorderStyle = FormBorderStyle.None, ShowInTaskbar = false, AutoSize = true };
                window.Controls.Add(new Label { Name = "lblTip", AutoSize = true });
            }
            string key = LastWord.StartsWith("1", StringComparison.Ordinal) ? "Shift+Tab" : "Tab";
            window.Controls["lblTip"].Text = TipText + Environment.NewLine + key + ": expand '" + LastWord.Substring(1) + "'";
            window.Show();
        }

        public void HideTipWindow()
        {
            window?.Hide();
        }

        public void CodeWindowMessageEx(int MsgVal, int wParam, int lParam, ref int lplRetVal, ref int msghkHwnd)
        {
        }

        public bool Visible => window != null && window.Visible;

        public void Shutdown()
        {
            window?.Close();
            window = null;
        }
    }
}
