// Stand-ins for the hot key helper of the VS 2003 edition (RenvaRel.CHotKeySuppClass, with its RenvaRel.CControlClass
// entries), which can't be had; ComStandIns (stubs/ole32) creates them for `New RenvaRel.CHotKeySupp` and
// `New RenvaRel.CControlClass`. The helper hands its calls on to WelsaZo's stand-in (CHotKeySupp.cs), which sees each
// entry through a WelsaZo.CControl over it, and raises that one's ChangeCaption as its own.
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using RenvaRel;

namespace HotKeyStandIn
{
    [Guid("B0C0CCFF-FA50-48AA-B051-6556E50D2B96"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CControl2K3 : RenvaRel.CControl
    {
        public string Name { get; set; }
        public string ParentKey { get; set; }
        public string ClassName { get; set; }
        public bool IsSelected { get; set; }
        public string Caption { get; set; }
    }

    [Guid("0B055020-AA93-40A3-A8BA-E99E48715A6D"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CHotKeySupp2K3 : _CHotKeySupp, __CHotKeySupp_Event
    {
        private sealed class Entry : WelsaZo.CControl
        {
            private readonly RenvaRel.CControl control;

            public Entry(RenvaRel.CControl control) { this.control = control; }

            public string Name { get { return control.Name; } set { control.Name = value; } }
            public string ParentKey { get { return control.ParentKey; } set { control.ParentKey = value; } }
            public string ClassName { get { return control.ClassName; } set { control.ClassName = value; } }
            public bool IsSelected { get { return control.IsSelected; } set { control.IsSelected = value; } }
            public string Caption { get { return control.Caption; } set { control.Caption = value; } }
        }

        private readonly CHotKeySupp helper = new CHotKeySupp();
        private readonly List<RenvaRel.CControl> controls = new List<RenvaRel.CControl>();

        public event __CHotKeySupp_ChangeCaptionEventHandler ChangeCaption;

        public CHotKeySupp2K3()
        {
            helper.ChangeCaption += () => ChangeCaption?.Invoke();
        }

        public object Controls
        {
            get { return new ArrayList(controls); }
        }

        public void Init(ref EnvDTE.DTE oDTE, ref SolvaRen.CAppSettings AppSettingsObject_HKCU, ref DAO.Database oPersonalDb, ref DAO.Workspace csWorkspace, ref string DesignerName)
        {
            var dte = (EnvDTE80.DTE2)oDTE;
            DraraRen.CAppSettings settings = null;
            helper.Init(ref dte, ref settings, ref oPersonalDb, ref csWorkspace, ref DesignerName);
        }

        public void AddControl(ref RenvaRel.CControl Control)
        {
            controls.Add(Control);
            WelsaZo.CControl entry = new Entry(Control);
            helper.AddControl(ref entry);
        }

        public bool GetOption() { return helper.GetOption(); }

        public void Shutdown() { helper.Shutdown(); }
    }
}
