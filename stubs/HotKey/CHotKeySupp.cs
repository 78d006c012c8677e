// Stand-in for the hot key helper of the product's COM component (WelsaZo.CHotKeySuppClass and its CControlClass),
// which can't be had; ComStandIns (stubs/ole32) creates them for `New CHotKeySupp` and `New CControl`. Its dialog
// lists the controls added with their captions; Assign gives each caption that has no hot key ("&") one, on its
// first letter or digit that no other caption's hot key uses (case aside); Apply raises ChangeCaption, for the
// captions to be written back from Controls.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using WelsaZo;

namespace HotKeyStandIn
{
    [Guid("0F6D2E85-A74C-409C-A900-BCC878392AAD"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CControl : WelsaZo.CControl
    {
        public string Name { get; set; }
        public string ParentKey { get; set; }
        public string ClassName { get; set; }
        public bool IsSelected { get; set; }
        public string Caption { get; set; }
    }

    [Guid("2E6B7E6E-1F4C-4854-961B-1BAB10B62656"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CHotKeySupp : _CHotKeySupp, __CHotKeySupp_Event
    {
        private readonly List<WelsaZo.CControl> controls = new List<WelsaZo.CControl>();
        private string designerName;
        private Form dialog;

        public event __CHotKeySupp_ChangeCaptionEventHandler ChangeCaption;

        public object Controls
        {
            get { return new ArrayList(controls); }
        }

        public void Init(ref EnvDTE80.DTE2 oDTE, ref DraraRen.CAppSettings AppSettingsObject_HKCU, ref DAO.Database oPersonalDb, ref DAO.Workspace csWorkspace, ref string DesignerName)
        {
            designerName = DesignerName;
        }

        public void AddControl(ref WelsaZo.CControl Control)
        {
            controls.Add(Control);
        }

        public bool GetOption()
        {
            var list = new ListBox { Name = "lstControls", Dock = DockStyle.Fill };
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 32 };
            var assign = new Button { Name = "btnAssign", Text = "A&ssign" };
            assign.Click += (s, e) =>
            {
                Assign();
                Fill(list);
            };
            var apply = new Button { Name = "btnApply", Text = "&Apply" };
            apply.Click += (s, e) => ChangeCaption?.Invoke();
            var close = new Button { Name = "btnClose", Text = "&Close" };
            close.Click += (s, e) => dialog.Close();
            buttons.Controls.AddRange(new Control[] { assign, apply, close });
            dialog = new Form { Name = "HotKeySupp", Text = "Hot Keys - " + designerName };
            dialog.Controls.Add(list);
            dialog.Controls.Add(buttons);
            Fill(list);
            dialog.ShowDialog();
            return true;
        }

        private void Fill(ListBox list)
        {
            list.Items.Clear();
            list.Items.AddRange(controls.Select(c => (object)(c.Name + ": " + c.Caption)).ToArray());
        }

        private void Assign()
        {
            var used = new HashSet<char>(controls.Select(c => HotKey(c.Caption)).Where(k => k != '\0'));
            foreach (WelsaZo.CControl control in controls.Where(c => HotKey(c.Caption) == '\0'))
            {
                string caption = control.Caption ?? "";
                int at = Enumerable.Range(0, caption.Length).Where(i => char.IsLetterOrDigit(caption[i]) && !used.Contains(char.ToUpperInvariant(caption[i]))).DefaultIfEmpty(-1).First();
                if (at < 0)
                    continue;
                used.Add(char.ToUpperInvariant(caption[at]));
                control.Caption = caption.Insert(at, "&");
            }
        }

        // The character after a single "&" ("&&" is a plain "&"), upper case; '\0' when there is none.
        private static char HotKey(string caption)
        {
            caption = caption ?? "";
            for (int i = 0; i < caption.Length - 1; i++)
            {
                if (caption[i] != '&')
                    continue;
                if (caption[i + 1] != '&')
                    return char.ToUpperInvariant(caption[i + 1]);
                i++;
            }
            return '\0';
        }

        public void Shutdown()
        {
            dialog?.Dispose();
            dialog = null;
        }
    }
}
