// Stand-in for the Code Library Explorer of the 2K5 edition's code library COM component
// (BelveTor.CCodeLibraryManagerClass, declared in 056), which can't be had; ComStandIns (stubs/ole32) creates it for
// `New CCodeLibraryManager`. Create makes its tool window, a tree (tvwLibrary) of the library kept in the personal
// database's table CodeLibrary (ItemID, ParentID, Name, Code; made empty on the first use; a row without code is a
// folder, ParentID 0 is the top). Its commands: InsertInCode puts the selected item's code at the caret of the
// active document, CopyToClipboard copies it, Refresh reads the table again, InsertIterativeCode asks the add-in
// (InsertIterativeCodeAsked) to insert the selected item, keyed by its ItemID, as iterative code. NewFolder and
// NewItem ask in a plain window for the name (first offered: "New Folder", "New Item") and the item's code, and add
// the row under the selected folder (the selected item's folder; the top when none is selected); Rename asks for the
// selected node's new name, Delete removes it with all that it holds; the tree is read again after each. Split style
// is not handled. The tree asks for no popup menu.
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using BelveTor;
using EnvDTE;

namespace CodeLibraryStandIn
{
    [Guid("01E0C75E-A06F-4540-810E-2B12D47AEC0A"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CCodeLibraryManager : _CCodeLibraryManager, __CCodeLibraryManager_Event
    {
        private const string Table = "CodeLibrary";

        private DTE dte;
        private AddIn addIn;
        private DAO.Database database;
        private Window window;
        private CodeLibraryPane pane;

        public event __CCodeLibraryManager_InsertIterativeCodeAskedEventHandler InsertIterativeCodeAsked;
        public event __CCodeLibraryManager_MenuPopupAskedEventHandler MenuPopupAsked { add { } remove { } }

        public void Init(ref DTE DTEObject, ref AddIn AddInObject, ref CyvaTor.CAppSettings AppSettingsObject_HKCU, ref CyvaTor.CAppSettings AppSettingsObject_HKLM, ref DAO.Database oPersonalDb, ref DAO.Database oTeamDb, ref DAO.Workspace csWorkspace)
        {
            dte = DTEObject;
            addIn = AddInObject;
            database = oPersonalDb;
        }

        public void Create()
        {
            object control = null;
            window = ((EnvDTE80.Windows2)dte.Windows).CreateToolWindow2(addIn, typeof(CodeLibraryPane).Assembly.Location, typeof(CodeLibraryPane).FullName,
                "Code Library Explorer - by CodeSMART", "{" + typeof(CodeLibraryPane).GUID + "}", ref control);
            pane = (CodeLibraryPane)control;
            Load();
        }

        public Window WindowObject() => window;

        public void ShowToolWindow() => window.Visible = true;

        public void Shutdown()
        {
            window?.Close(vsSaveChanges.vsSaveChangesNo);
            window = null;
            pane = null;
        }

        public void RefreshContents(ref DAO.Database oPersonalDb, ref DAO.Database oTeamDb, ref DAO.Workspace csWorkspace)
        {
            database = oPersonalDb;
            Load();
        }

        public void InsertInCode(ref string Name, ref string Text)
        {
            ((TextDocument)dte.ActiveDocument.Object("TextDocument")).Selection.Insert(Text, (int)vsInsertFlags.vsInsertFlagsCollapseToEnd);
        }

        public bool HandleCommand(ref string CommandName)
        {
            TreeNode node = pane?.Tree.SelectedNode;
            string code = node?.Tag as string;
            switch (CommandName.Substring(CommandName.LastIndexOf('.') + 1))
            {
                case "CodeLibrary_InsertInCode":
                    if (code != null && dte.ActiveDocument != null)
                    {
                        string name = node.Text;
                        InsertInCode(ref name, ref code);
                    }
                    return true;
                case "CodeLibrary_InsertIterativeCode":
                    if (code != null)
                    {
                        string key = node.Name;
                        InsertIterativeCodeAsked?.Invoke(ref key);
                    }
                    return true;
                case "CodeLibrary_CopyToClipboard":
                    if (code != null)
                        Clipboard.SetText(code);
                    return true;
                case "CodeLibrary_Refresh":
                    Load();
                    return true;
                case "CodeLibrary_NewFolder":
                case "CodeLibrary_NewItem":
                    string newCode = CommandName.EndsWith("Folder") ? null : "";
                    string title = newCode == null ? "New Folder" : "New Item";
                    string newName = pane == null ? null : Ask(title, title, ref newCode);
                    if (newName != null)
                    {
                        TreeNode folder = node != null && code != null ? node.Parent : node;
                        int id = 1;
                        DAO.Recordset rs = database.OpenRecordset(Table, DAO.RecordsetTypeEnum.dbOpenTable);
                        for (; !rs.EOF; rs.MoveNext())
                            id = Math.Max(id, Convert.ToInt32(rs.Fields["ItemID"].Value) + 1);
                        rs.AddNew();
                        rs.Fields["ItemID"].Value = id;
                        rs.Fields["ParentID"].Value = folder == null ? 0 : Convert.ToInt32(folder.Name);
                        rs.Fields["Name"].Value = newName;
                        if (newCode != null)
                            rs.Fields["Code"].Value = newCode;
                        rs.Update();
                        rs.Close();
                        Load();
                        pane.Tree.SelectedNode = pane.Tree.Nodes.Find(id.ToString(), true)[0];
                    }
                    return true;
                case "CodeLibrary_Rename":
                    string noCode = null;
                    newName = node == null ? null : Ask("Rename", node.Text, ref noCode);
                    if (newName != null)
                    {
                        DAO.Recordset rs = Row(node.Name);
                        rs.Edit();
                        rs.Fields["Name"].Value = newName;
                        rs.Update();
                        rs.Close();
                        Load();
                    }
                    return true;
                case "CodeLibrary_Delete":
                    if (node != null)
                    {
                        Delete(node);
                        Load();
                    }
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>The table open at the row whose ItemID is given.</summary>
        private DAO.Recordset Row(string id)
        {
            DAO.Recordset rs = database.OpenRecordset(Table, DAO.RecordsetTypeEnum.dbOpenTable);
            while (!rs.EOF && Convert.ToString(rs.Fields["ItemID"].Value) != id)
                rs.MoveNext();
            return rs;
        }

        private void Delete(TreeNode node)
        {
            foreach (TreeNode child in node.Nodes)
                Delete(child);
            DAO.Recordset rs = Row(node.Name);
            if (!rs.EOF)
                rs.Delete();
            rs.Close();
        }

        /// <summary>
        /// A plain window asking for a name and, unless code is null, the code; the name, or null when it is cancelled or
        /// left empty.
        /// </summary>
        private static string Ask(string title, string name, ref string code)
        {
            using (var form = new Form { Text = title, Width = 420, Height = code == null ? 120 : 320 })
            {
                var txtName = new TextBox { Name = "txtName", Text = name, Dock = DockStyle.Top };
                var txtCode = new TextBox { Name = "txtCode", Text = code, Multiline = true, AcceptsReturn = true, AcceptsTab = true, ScrollBars = ScrollBars.Both, Dock = DockStyle.Fill };
                var btnOK = new Button { Name = "btnOK", Text = "OK", DialogResult = DialogResult.OK };
                var btnCancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Left = btnOK.Width + 8 };
                var buttons = new Panel { Dock = DockStyle.Bottom, Height = btnOK.Height + 8 };
                buttons.Controls.AddRange(new Control[] { btnOK, btnCancel });
                if (code != null)
                    form.Controls.Add(txtCode);
                form.Controls.AddRange(new Control[] { txtName, buttons });
                form.AcceptButton = btnOK;
                form.CancelButton = btnCancel;
                if (form.ShowDialog() != DialogResult.OK || txtName.Text.Trim().Length == 0)
                    return null;
                if (code != null)
                    code = txtCode.Text;
                return txtName.Text.Trim();
            }
        }

        // The table's rows as a tree, each folder's items under it.
        private void Load()
        {
            if (pane == null)
                return;
            try
            {
                database.TableDefs[Table].ToString();
            }
            catch (COMException)
            {
                DAO.TableDef table = database.CreateTableDef(Table);
                table.Fields.Append(table.CreateField("ItemID", DAO.DataTypeEnum.dbLong));
                table.Fields.Append(table.CreateField("ParentID", DAO.DataTypeEnum.dbLong));
                table.Fields.Append(table.CreateField("Name", DAO.DataTypeEnum.dbText, 255));
                table.Fields.Append(table.CreateField("Code", DAO.DataTypeEnum.dbMemo));
                database.TableDefs.Append(table);
            }
            var nodes = new System.Collections.Generic.Dictionary<int, TreeNode>();
            var parents = new System.Collections.Generic.Dictionary<TreeNode, int>();
            DAO.Recordset rows = database.OpenRecordset(Table, DAO.RecordsetTypeEnum.dbOpenTable);
            for (; !rows.EOF; rows.MoveNext())
            {
                object code = rows.Fields["Code"].Value;
                var node = new TreeNode(Convert.ToString(rows.Fields["Name"].Value)) { Name = Convert.ToString(rows.Fields["ItemID"].Value), Tag = code is string ? code : null };
                nodes[Convert.ToInt32(rows.Fields["ItemID"].Value)] = node;
                parents[node] = Convert.ToInt32(rows.Fields["ParentID"].Value);
            }
            rows.Close();
            pane.Tree.Nodes.Clear();
            foreach (var item in parents)
                (nodes.TryGetValue(item.Value, out TreeNode parent) ? parent.Nodes : pane.Tree.Nodes).Add(item.Key);
        }
    }

    public class CodeLibraryPane : UserControl
    {
        public readonly TreeView Tree = new TreeView { Name = "tvwLibrary", Dock = DockStyle.Fill, HideSelection = false };

        public CodeLibraryPane()
        {
            Controls.Add(Tree);
        }
    }
}
