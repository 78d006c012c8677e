// Stand-in for the controls tree of the 2K5 edition's component (AxCsControlsTreeNet2K5.CControlsTreeClass, declared
// in 048), which can't be had; ComStandIns (stubs/ole32) creates it for `New CControlsTree`. It hands its calls on to
// CodeSMART 10's stand-in (CControlsTree.cs) and raises that one's ExecuteCommandAsked as its own.
using System.Runtime.InteropServices;
using AxCsControlsTreeNet2K5;

namespace ControlsTreeStandIn
{
    [Guid("9F2FA644-3A8A-461B-8621-4BD14AE98D98"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CControlsTree2K5 : _CControlsTree, __CControlsTree_Event
    {
        private readonly CControlsTree tree = new CControlsTree();

        public event __CControlsTree_ExecuteCommandAskedEventHandler ExecuteCommandAsked;

        public CControlsTree2K5()
        {
            tree.ExecuteCommandAsked += (ref short CommandID, ref string ExtraArgs) => ExecuteCommandAsked?.Invoke(ref CommandID, ref ExtraArgs);
        }

        public EnvDTE.ProjectItem ProjectItem { get => tree.ProjectItem; set => tree.ProjectItem = value; }

        public void Init(EnvDTE.DTE oDTE, EnvDTE.AddIn oAddIn, CyvaTor.CAppSettings AppSettingsObject_HKCU, CyvaTor.CAppSettings AppSettingsObject_HKLM)
        {
            DraraRen.CAppSettings settings = null;
            tree.Init(ref oDTE, ref oAddIn, ref settings, ref settings);
        }

        public void Create() => tree.Create();
        public EnvDTE.Window WindowObject() => tree.WindowObject();
        public void ShowWindow() => tree.ShowWindow();
        public void Shutdown() => tree.Shutdown();
        public void Clear() => tree.Clear();
        public bool HandleCommand(string CommandName) => tree.HandleCommand(ref CommandName);
        public void ExecuteCommand(short CommandID) => tree.ExecuteCommand(ref CommandID);
        public void SelectInTree(string Key) => tree.SelectInTree(ref Key);
        public void SaveState() => tree.SaveState();
        public void RestoreState() => tree.RestoreState();

        public void AddComponent(string AssemblyName, string ClassName, string ControlType, string ParentKey, string Key, string NodeText, bool TabStop, bool IsControl, object Component)
            => tree.AddComponent(ref AssemblyName, ref ClassName, ref ControlType, ref ParentKey, ref Key, ref NodeText, ref TabStop, ref IsControl, ref Component);
    }
}
