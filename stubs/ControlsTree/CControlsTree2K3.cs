// Stand-in for the Designer Explorer's tree of the VS 2003 edition (AxCsControlsTreeNet2K3.CControlsTreeClass,
// declared in 090), which can't be had; ComStandIns (stubs/ole32) creates it for `New CControlsTreeClass`. It hands
// its calls on to CodeSMART 10's stand-in (CControlsTree.cs) and raises that one's ExecuteCommandAsked as its own.
using System.Runtime.InteropServices;
using AxCsControlsTreeNet2K3;

namespace ControlsTreeStandIn
{
    [Guid("E07B5D39-8A14-4F2C-B6D3-9C1A2F7E4085"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CControlsTree2K3 : _CControlsTree, __CControlsTree_Event
    {
        private readonly CControlsTree tree = new CControlsTree();

        public event __CControlsTree_ExecuteCommandAskedEventHandler ExecuteCommandAsked;

        public CControlsTree2K3()
        {
            tree.ExecuteCommandAsked += (ref short CommandID, ref string ExtraArgs) => ExecuteCommandAsked?.Invoke(ref CommandID, ref ExtraArgs);
        }

        public EnvDTE.ProjectItem ProjectItem
        {
            get { return tree.ProjectItem; }
            set { tree.ProjectItem = value; }
        }

        public void Init(EnvDTE.DTE oDTE, EnvDTE.AddIn oAddIn, SolvaRen.CAppSettings AppSettingsObject_HKCU, SolvaRen.CAppSettings AppSettingsObject_HKLM)
        {
            DraraRen.CAppSettings none = null;
            tree.Init(ref oDTE, ref oAddIn, ref none, ref none);
        }

        public void Create() { tree.Create(); }

        public EnvDTE.Window WindowObject() { return tree.WindowObject(); }

        public void ShowWindow() { tree.ShowWindow(); }

        public void Shutdown() { tree.Shutdown(); }

        public void Clear() { tree.Clear(); }

        public bool HandleCommand(string CommandName) { return tree.HandleCommand(ref CommandName); }

        public void ExecuteCommand(short CommandID) { tree.ExecuteCommand(ref CommandID); }

        public void SelectInTree(string Key) { tree.SelectInTree(ref Key); }

        public void SaveState() { tree.SaveState(); }

        public void RestoreState() { tree.RestoreState(); }

        public void AddComponent(string AssemblyName, string ClassName, string ControlType, string ParentKey, string Key, string NodeText, bool TabStop, bool IsControl, object Component)
        {
            tree.AddComponent(ref AssemblyName, ref ClassName, ref ControlType, ref ParentKey, ref Key, ref NodeText, ref TabStop, ref IsControl, ref Component);
        }
    }
}
