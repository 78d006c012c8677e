// Stand-in for the hot key helper of the 2K5 edition's component (CytaTra.CHotKeySuppClass and its CControlClass,
// declared in 043), which can't be had; ComStandIns (stubs/ole32) creates them for `New CHotKeySupp` and
// `New CControl`. It hands its calls on to CodeSMART 10's stand-in (CHotKeySupp.cs), the controls seen through
// WelsaZo's CControl, and raises its ChangeCaption as its own; Controls gives back the controls added.
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using CytaTra;

namespace HotKeyStandIn
{
    [Guid("215FD3DF-6D9D-4AAC-9A85-CF8A5014AAD5"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CControl2K5 : CytaTra.CControl
    {
        public string Name { get; set; }
        public string ParentKey { get; set; }
        public string ClassName { get; set; }
        public bool IsSelected { get; set; }
        public string Caption { get; set; }
    }

    [Guid("A7556751-F83E-429C-950A-177894407D73"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CHotKeySupp2K5 : _CHotKeySupp, __CHotKeySupp_Event
    {
        // A 2K5 control as the CodeSMART 10 helper sees it.
        private sealed class Control : WelsaZo.CControl
        {
            private readonly CytaTra.CControl control;

            public Control(CytaTra.CControl control) { this.control = control; }

            public string Name { get => control.Name; set => control.Name = value; }
            public string ParentKey { get => control.ParentKey; set => control.ParentKey = value; }
            public string ClassName { get => control.ClassName; set => control.ClassName = value; }
            public bool IsSelected { get => control.IsSelected; set => control.IsSelected = value; }
            public string Caption { get => control.Caption; set => control.Caption = value; }
        }

        private readonly CHotKeySupp helper = new CHotKeySupp();
        private readonly List<CytaTra.CControl> controls = new List<CytaTra.CControl>();

        public event __CHotKeySupp_ChangeCaptionEventHandler ChangeCaption;

        public CHotKeySupp2K5()
        {
            helper.ChangeCaption += () => ChangeCaption?.Invoke();
        }

        public object Controls => new ArrayList(controls);

        public void Init(ref EnvDTE.DTE oDTE, ref CyvaTor.CAppSettings AppSettingsObject_HKCU, ref DAO.Database oPersonalDb, ref DAO.Workspace csWorkspace, ref string DesignerName)
        {
            var dte = (EnvDTE80.DTE2)oDTE;
            DraraRen.CAppSettings settings = null;
            helper.Init(ref dte, ref settings, ref oPersonalDb, ref csWorkspace, ref DesignerName);
        }

        public void AddControl(ref CytaTra.CControl Control)
        {
            controls.Add(Control);
            WelsaZo.CControl seen = new Control(Control);
            helper.AddControl(ref seen);
        }

        public bool GetOption() => helper.GetOption();

        public void Shutdown() => helper.Shutdown();
    }
}
