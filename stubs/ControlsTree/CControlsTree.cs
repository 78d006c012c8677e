// Stand-in for the controls tree COM component (GalvaVan.CControlsTreeClass) that the Designer Explorer drives,
// which can't be had; ComStandIns (stubs/ole32) creates it for `New CControlsTreeClass`. Its tool window (made through
// the IDE's CreateToolWindow2) holds a tree: AddComponent adds a node under its parent's key (at the top when that
// key has no node yet), Clear empties it, SelectInTree selects a node by key. HandleCommand asks for the Designer
// Explorer's commands (DesignerExplorer_*) by raising ExecuteCommandAsked with the command's number (the editions'
// ECommandID) and the selected node's key. The window's state (expanded nodes kept over a refresh) is not here:
// SaveState and RestoreState keep nothing.
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using GalvaVan;

namespace ControlsTreeStandIn
{
    [Guid("78FE7AFA-8B48-4BEB-B6E2-7BABA47A744B"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CControlsTree : _CControlsTree, __CControlsTree_Event
    {
        private EnvDTE.DTE dte;
        private EnvDTE.AddIn addIn;
        private EnvDTE.Window window;
        private TreeView tree;

        public event __CControlsTree_ExecuteCommandAskedEventHandler ExecuteCommandAsked;

        public EnvDTE.ProjectItem ProjectItem { get; set; }

        public void Init(ref EnvDTE.DTE oDTE, ref EnvDTE.AddIn oAddIn, ref DraraRen.CAppSettings AppSettingsObject_HKCU, ref DraraRen.CAppSettings AppSettingsObject_HKLM)
        {
            dte = oDTE;
            addIn = oAddIn;
        }

        public void Create()
        {
            object control = null;
            window = ((EnvDTE80.Windows2)dte.Windows).CreateToolWindow2(addIn, typeof(TreeView).Assembly.Location, typeof(TreeView).FullName,
                "Designer Explorer", "{" + typeof(CControlsTree).GUID + "}", ref control);
            tree = (TreeView)control;
            tree.Name = "tvwComponents";
        }

        public EnvDTE.Window WindowObject()
        {
            return window;
        }

        public void ShowWindow()
        {
            window.Visible = true;
        }

        public void Shutdown()
        {
            window?.Close(EnvDTE.vsSaveChanges.vsSaveChangesNo);
            window = null;
        }

        public void Clear()
        {
            tree?.Nodes.Clear();
        }

        // The Designer Explorer's command names and the numbers that the editions' ExecuteCommandAsked handlers take.
        private static readonly Dictionary<string, short> Commands = new Dictionary<string, short>
        {
            { "DesignerExplorer_GoToControl", 1 }, { "DesignerExplorer_ShowProperties", 2 }, { "DesignerExplorer_ChangeNameAndText", 3 },
            { "DesignerExplorer_Refresh", 4 }, { "DesignerExplorer_BringToFront", 5 }, { "DesignerExplorer_SendToBack", 6 },
            { "DesignerExplorer_Delete", 7 },
        };

        public bool HandleCommand(ref string CommandName)
        {
            if (!Commands.TryGetValue(CommandName, out short id))
                return false;
            string key = tree?.SelectedNode?.Name ?? "";
            ExecuteCommandAsked?.Invoke(ref id, ref key);
            return true;
        }

        public void ExecuteCommand(ref short CommandID)
        {
        }

        public void SelectInTree(ref string Key)
        {
            TreeNode[] found = tree.Nodes.Find(Key, true);
            if (found.Length > 0)
                tree.SelectedNode = found[0];
        }

        public void SaveState()
        {
        }

        public void RestoreState()
        {
        }

        public void AddComponent(ref string AssemblyName, ref string ClassName, ref string ControlType, ref string ParentKey, ref string Key, ref string NodeText, ref bool TabStop, ref bool IsControl, ref object Component)
        {
            TreeNode[] parent = string.IsNullOrEmpty(ParentKey) ? new TreeNode[0] : tree.Nodes.Find(ParentKey, true);
            (parent.Length > 0 ? parent[0].Nodes : tree.Nodes).Add(Key, NodeText);
        }
    }
}
