// Stand-in for CodeSMART 10's window layouts COM component (AxCsWindowLayoutsNet10.CWindowLayoutsClass), which can't
// be had; ComStandIns (stubs/ole32) creates it for `New CWindowLayouts` in 049. A layout is the set of tool windows
// shown, kept by name in the HKCU settings section WindowLayouts (Names: the layouts' names; each layout: its tool
// windows' captions; separated by '|'). ShowManager is a plain window of the layouts: Save keeps the tool windows
// shown now under the name typed, Apply shows the selected layout's tool windows and hides the others.
using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using AxCsWindowLayoutsNet10;

namespace WindowLayoutsStandIn
{
    [Guid("0293E65B-11CE-438E-8230-BDCC7BFD5882"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CWindowLayouts : _CWindowLayouts
    {
        internal const string Section = "WindowLayouts";

        private Func<EnvDTE.Windows> windows;
        private Func<string, string> get;
        private Action<string, string> set;

        public void Init(EnvDTE80.DTE2 DTEObject, DraraRen.CAppSettings AppSettings_HKCU)
        {
            Init(() => DTEObject.Windows, key =>
            {
                string section = Section;
                object none = "";
                return Convert.ToString(AppSettings_HKCU.GetSetting(ref section, ref key, ref none));
            }, (key, value) =>
            {
                string section = Section;
                object setting = value;
                AppSettings_HKCU.SaveSetting(ref section, ref key, ref setting);
            });
        }

        /// <summary>The IDE's windows and the settings section's reading and writing, for the 2K5 edition's stand-in too.</summary>
        internal void Init(Func<EnvDTE.Windows> ideWindows, Func<string, string> getSetting, Action<string, string> saveSetting)
        {
            windows = ideWindows;
            get = getSetting;
            set = saveSetting;
        }

        public void ShowManager()
        {
            using (var form = new Form { Text = "Window Layouts Manager", Width = 360, Height = 300 })
            {
                var name = new TextBox { Name = "txtName", Dock = DockStyle.Top };
                var list = new ListBox { Name = "lstLayouts", Dock = DockStyle.Fill };
                list.Items.AddRange(Get("Names").Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries));
                var save = new Button { Name = "btnSave", Text = "Save" };
                var apply = new Button { Name = "btnApply", Text = "Apply", Left = save.Width + 8 };
                var close = new Button { Name = "btnClose", Text = "Close", DialogResult = DialogResult.Cancel, Left = 2 * (save.Width + 8) };
                save.Click += (s, e) =>
                {
                    string layout = name.Text.Trim();
                    if (layout.Length == 0 || layout.Contains("|"))
                        return;
                    if (!list.Items.Contains(layout))
                        list.Items.Add(layout);
                    Set(layout, string.Join("|", ToolWindows().Where(w => w.Visible).Select(w => w.Caption)));
                    Set("Names", string.Join("|", list.Items.Cast<string>()));
                };
                apply.Click += (s, e) =>
                {
                    if (list.SelectedItem == null)
                        return;
                    var shown = Get((string)list.SelectedItem).Split('|');
                    foreach (var window in ToolWindows())
                        window.Visible = shown.Contains(window.Caption);
                };
                var buttons = new Panel { Dock = DockStyle.Bottom, Height = save.Height + 8 };
                buttons.Controls.AddRange(new Control[] { save, apply, close });
                form.Controls.AddRange(new Control[] { list, name, buttons });
                form.CancelButton = close;
                form.ShowDialog();
            }
        }

        private System.Collections.Generic.IEnumerable<EnvDTE.Window> ToolWindows()
        {
            return windows().Cast<EnvDTE.Window>().Where(w => w.Type == EnvDTE.vsWindowType.vsWindowTypeToolWindow).ToList();
        }

        private string Get(string key)
        {
            return get(key);
        }

        private void Set(string key, string value)
        {
            set(key, value);
        }
    }
}
