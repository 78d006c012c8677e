// Part of the code explorer stand-in (see CSolutionExplorer2K3.cs): the control of its tool window. The tree lists the
// solution, its projects, their items and each item's code elements; the navigation pane below it lists the nodes last
// clicked in the tree, the newest first, the marked ones in bold.
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using EnvDTE;

namespace SolExplorerStandIn
{
    public sealed class ExplorerPane : UserControl
    {
        internal readonly TreeView Tree = new TreeView { Name = "tvwExplorer", Dock = DockStyle.Fill, HideSelection = false, ImageList = new ImageList() };
        internal readonly ListView Navi = new ListView { Name = "lvwNavi", Dock = DockStyle.Bottom, View = View.List, MultiSelect = false, HideSelection = false };
        internal CSolutionExplorer2K3 Owner;

        public ExplorerPane()
        {
            Controls.Add(Tree);
            Controls.Add(Navi);
            Tree.MouseUp += OnTreeMouseUp;
            Navi.MouseUp += OnNaviMouseUp;
        }

        internal void Fill(Solution solution)
        {
            Tree.Nodes.Clear();
            Navi.Items.Clear();
            TreeNode root = Tree.Nodes.Add("Solution '" + Path.GetFileNameWithoutExtension(solution.FullName) + "'");
            foreach (Project project in solution.Projects)
                AddItems(root.Nodes.Add(project.Name), project, project.ProjectItems);
            Tree.ExpandAll();
        }

        private static void AddItems(TreeNode node, object tag, ProjectItems items)
        {
            node.Tag = tag;
            if (items == null)
                return;
            foreach (ProjectItem item in items)
            {
                TreeNode itemNode = node.Nodes.Add(item.Name);
                AddItems(itemNode, item, item.ProjectItems);
                if (item.FileCodeModel != null)
                    AddElements(itemNode, item.FileCodeModel.CodeElements);
            }
        }

        private static void AddElements(TreeNode node, CodeElements elements)
        {
            foreach (CodeElement element in elements)
            {
                if (element.Kind == vsCMElement.vsCMElementImportStmt || element.Kind == vsCMElement.vsCMElementOptionStmt || element.Kind == vsCMElement.vsCMElementAttribute || element.Kind == vsCMElement.vsCMElementParameter)
                    continue;
                TreeNode elementNode = node.Nodes.Add(element.Name);
                elementNode.Tag = element;
                AddElements(elementNode, element.Children);
            }
        }

        /// <summary>Selects the node of a project item (a document's), where the tree holds it.</summary>
        internal void SelectItem(ProjectItem item)
        {
            string file = item?.get_FileNames(1);
            TreeNode node = All(Tree.Nodes).FirstOrDefault(n => n.Tag is ProjectItem i && i.get_FileNames(1) == file);
            if (file != null && node != null)
                Tree.SelectedNode = node;
        }

        private static System.Collections.Generic.IEnumerable<TreeNode> All(TreeNodeCollection nodes)
        {
            return nodes.Cast<TreeNode>().SelectMany(n => new[] { n }.Concat(All(n.Nodes)));
        }

        private void OnTreeMouseUp(object sender, MouseEventArgs e)
        {
            TreeNode node = Tree.GetNodeAt(e.X, e.Y);
            if (node == null)
            {
                if (e.Button == MouseButtons.Right)
                    Owner.RaiseEmptyAreaMenuAsked();
                return;
            }
            Tree.SelectedNode = node;
            if (e.Button == MouseButtons.Right)
            {
                Owner.ShowTreeMenu();
                return;
            }
            if (node.Tag != null)
            {
                foreach (ListViewItem old in Navi.Items.Cast<ListViewItem>().Where(i => i.Tag == node).ToList())
                    Navi.Items.Remove(old);
                Navi.Items.Insert(0, new ListViewItem(node.Text) { Tag = node });
            }
            if (node.Tag is CodeElement element)
                Owner.RaiseNodeClick(element);
        }

        private void OnNaviMouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Right)
                return;
            ListViewItem item = Navi.GetItemAt(e.X, e.Y);
            if (item != null)
                item.Selected = true;
            Owner.RaiseNaviAreaMenuAsked(item != null, NodeType(item), item != null && item.Font.Bold, (short)Navi.Items.Count);
        }

        /// <summary>0 for a code element, 1 for a project item, 2 for a project.</summary>
        private static short NodeType(ListViewItem item)
        {
            object tag = ((TreeNode)item?.Tag)?.Tag;
            return (short)(tag is CodeElement ? 0 : tag is ProjectItem ? 1 : 2);
        }

        /// <summary>The commands of the navigation pane's menu, on its selected entry; false for any other.</summary>
        internal bool HandleNaviCommand(string name)
        {
            ListViewItem item = Navi.SelectedItems.Cast<ListViewItem>().FirstOrDefault();
            var node = (TreeNode)item?.Tag;
            switch (name)
            {
                case "CodeExp_ViewCode":
                    if (!Owner.GoTo(node?.Tag as CodeElement, false, false))
                        (node?.Tag as ProjectItem)?.Open(Constants.vsViewKindCode).Activate();
                    return true;
                case "CodeExp_SelectInTree":
                    if (node != null)
                        Tree.SelectedNode = node;
                    return true;
                case "CodeExp_MarkNode":
                case "CodeExp_UnmarkNode":
                    if (item != null)
                        item.Font = new Font(Navi.Font, name == "CodeExp_MarkNode" ? FontStyle.Bold : FontStyle.Regular);
                    return true;
                case "CodeExp_DeleteNavi":
                    item?.Remove();
                    return true;
                case "CodeExp_ClearNavi":
                    Navi.Items.Clear();
                    return true;
            }
            return false;
        }
    }
}
