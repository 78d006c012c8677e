// Stand-in for the property tips window of the product's COM component (SoldeLia.CPropertyTipsClass), which can't be
// had; ComStandIns (stubs/ole32) creates it for `New CPropertyTips`. StartTimer raises OnTimer once the interval that
// SetTimerInterval gave (ms) has passed, and again after each further interval until StopTimer. ShowTipWindow shows
// the items added since RemoveItems, one "name: value" line each, in a small window at the screen point given; the
// window raises CloseOnTimer after the CloseInterval (seconds) of the PropertyTips settings handed to Init.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using SoldeLia;

namespace PropertyTipsStandIn
{
    [Guid("D14D4AA6-5B76-4E0D-A4F6-754716F85E74"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CPropertyTips : _CPropertyTips, __CPropertyTips_Event
    {
        private readonly Timer delay = new Timer();
        private readonly Timer close = new Timer();
        private readonly List<string> items = new List<string>();
        private Form window;
        private ListBox list;

        public event __CPropertyTips_OnTimerEventHandler OnTimer;
        public event __CPropertyTips_CloseOnTimerEventHandler CloseOnTimer;

        public CPropertyTips()
        {
            delay.Tick += (sender, e) => OnTimer?.Invoke();
            close.Tick += (sender, e) =>
            {
                close.Stop();
                CloseOnTimer?.Invoke();
            };
        }

        public bool Visible()
        {
            return window != null && window.Visible;
        }

        public void Init(ref DraraRen.CAppSettings AppSettingsObject, ref EnvDTE80.DTE2 VBEObject, ref int hMainWnd)
        {
            string section = "PropertyTips", key = "CloseInterval";
            object seconds = 5;
            SetCloseInterval(AppSettingsObject.GetSetting(ref section, ref key, ref seconds));
        }

        internal void SetCloseInterval(object seconds)
        {
            close.Interval = Math.Max(1, Convert.ToInt32(seconds)) * 1000;
        }

        public void Shutdown()
        {
            delay.Stop();
            close.Stop();
            window?.Dispose();
            window = null;
        }

        public void RemoveItems()
        {
            items.Clear();
        }

        public void AddItem(ref string String1, ref string String2)
        {
            items.Add(String1 + ": " + String2);
        }

        public void ShowTipWindow(ref int X, ref int Y)
        {
            if (window == null)
            {
                list = new ListBox { Name = "lstProperties", Dock = DockStyle.Fill, IntegralHeight = false };
                window = new Form { Name = "PropertyTips", FormBorderStyle = FormBorderStyle.None, ShowInTaskbar = false, StartPosition = FormStartPosition.Manual, TopMost = true };
                window.Controls.Add(list);
            }
            list.Items.Clear();
            list.Items.AddRange(items.ToArray());
            window.Location = new Point(X, Y);
            window.Show();
            close.Start();
        }

        public void HideTipWindow()
        {
            close.Stop();
            window?.Hide();
        }

        public void StartTimer()
        {
            delay.Start();
        }

        public void StopTimer()
        {
            delay.Stop();
        }

        public void SetTimerInterval(ref int iInterval)
        {
            delay.Interval = Math.Max(1, iInterval);
        }
    }
}
