/*
 * Keeps a tree of control folders in a DAO database and builds a list of standard properties for a
 * chosen Windows Forms control type. Init must run before ShowForm, because LoadInformation reads
 * folders through the database passed to Init, and Init binds the property grid to the
 * ControlWrapper that the property buttons change. Tree node Name keys begin with a prefix that
 * marks root, folder or item nodes, and folder keys end in the CtlFolders row ID, which renames
 * use to find the row. On load the combo box lists the Control types that can be created; Add
 * Control lists the writable properties of the selected type, and Add picks the checked ones into
 * the grid's object.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Windows.Forms;
using EnvDTE;
using EnvDTE80;
using CyvaTor;
using DAO;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    public partial class UIStdPropsForm : Form
    {
        #region Variables
        private DTE m_dteMain = null;
        private CAppSettings m_AppHKCU = null;

        private DBEngine m_DBEngine = null;
        private Workspace m_Workspace = null;
        private Database m_DBTeam = null;
        private ControlWrapper m_Control = null;

        /// <summary>
        /// Node key prefixes: root nodes, folder nodes (followed by the CtlFolders ID) and control
        /// item nodes. All are two characters long, which GetIDFromNode relies on.
        /// </summary>
        private const string S_PFX_ROOT = "R_";
        private const string S_PFX_FOLD = "A_";
        private const string S_PFX_ITEM = "B_";

        #endregion

        #region Constructor

        public UIStdPropsForm()
        {
            InitializeComponent();
        }
        #endregion

        #region Public Method



        /// <summary>
        /// Stores the shared automation and database objects and binds the grid to a new empty
        /// ControlWrapper. It always returns true.
        /// </summary>
        public bool Init(DTE oDTE, CAppSettings oAppHKCU, DBEngine oDBEngine, Workspace oWorkspace,
                         Database oDBTeam)
        {
            m_dteMain = oDTE;
            m_AppHKCU = oAppHKCU;

            m_DBEngine = oDBEngine;
            m_Workspace = oWorkspace;
            m_DBTeam = oDBTeam;
            m_Control = new ControlWrapper();
            this.propGrid.SelectedObject = m_Control;
            return true;
        }

        /// <summary>
        /// Clears and drops the wrapper and every held reference. After this, m_Control is null, so
        /// the property buttons need a new Init call.
        /// </summary>
        public void Shutdown()
        {
            m_Control.Clear();
            m_Control = null;
            

            m_dteMain = null;
            m_AppHKCU = null;

            m_DBEngine = null;
            m_Workspace = null;
            m_DBTeam = null;
        }

        /// <summary>
        /// Fills the tree before showing the form modally and returns the DialogResult as an int.
        /// </summary>
        public int ShowForm()
        {
            LoadInformation();
            return (int)this.ShowDialog();
        }
        #endregion

        #region Control Events

        private void btnOK_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void LoadInformation()
        {
            TreeNode nod1 = this.tvwControls.Nodes.Add(S_PFX_ROOT + "Designers", "Designers"); 
            nod1.Name = S_PFX_ROOT + "Designers";
            TreeNode nod2 = this.tvwControls.Nodes.Add(S_PFX_ROOT + "Controls", "Controls"); 
            nod2.Name = S_PFX_ROOT + "Controls";
            // The node is fetched back by its key. Only the Controls root receives folders from
            // the database.
            nod2 = this.tvwControls.Nodes[S_PFX_ROOT + "Controls"];
            nod2.Expand();

            Recordset rs = null;
            int iFolderID = 0;
            string strName = null;
            TreeNode nod3 = null;

            // Only folders of the common-control kind are read, into a read-only snapshot. Each
            // row becomes a child of Controls keyed by prefix plus ID, so ID 7 gives "A_7".
            rs = m_DBTeam.OpenRecordset ("SELECT * FROM CtlFolders WHERE Kind = "
                                         + ((int)ControlWrapper.ControlKind.ckCommonControl).ToString(),
                                        RecordsetTypeEnum.dbOpenSnapshot, RecordsetOptionEnum.dbConsistent,
                                        LockTypeEnum.dbOptimistic);
            while (!rs.EOF)
            {
                iFolderID = (int)rs.Fields["ID"].Value;
                strName = (string)rs.Fields["Name"].Value;
                nod3 = nod2.Nodes.Add(S_PFX_FOLD + iFolderID.ToString(), strName);
                nod3.Name = S_PFX_FOLD + iFolderID.ToString();
                rs.MoveNext();
            }
            rs.Close();
            rs = null;
        }
        private void btnAddFolder_Click(object sender, EventArgs e)
        {
            // A selection is needed to know which root the folder goes under.
            if (this.tvwControls.SelectedNode == null)
            {
                MessageBox.Show("No location selected for the new folder to be place to.", "CodeSMART",
                                 MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            TreeNode nodX = this.tvwControls.SelectedNode;
            // Walks up from the selected node to the nearest root node, so the new folder is
            // always added directly under a root. For example, selecting folder "A_7" puts the new
            // folder beside it under Controls.
            while (true)
            {
                if (IsControlsFolderNode(nodX))
                {
                    break;
                }
                nodX = nodX.Parent;
            }
            // A row is inserted first with a placeholder name and the common-control kind, so the
            // tree node can take the new ID.
            Recordset rsTB = m_DBTeam.OpenTable("CtlFolders", RecordsetTypeEnum.dbOpenTable);
            rsTB.AddNew();
            rsTB.Fields["Name"].Value = "New Folder";
            rsTB.Fields["Kind"].Value = ((int)ControlWrapper.ControlKind.ckCommonControl);
            rsTB.Update((int)UpdateTypeEnum.dbUpdateRegular, false);
            // Update leaves the row that was current before AddNew current; the new row is the last
            // one. Its ID becomes the node key, which later renames use to find the row.
            rsTB.MoveLast();
            int iID = (int)rsTB.Fields["ID"].Value;
            rsTB.Close();
            rsTB = null;


            // The new node is selected and put into label edit. The name the user types is stored
            // by OnAfterNodeEdit.
            TreeNode nod = nodX.Nodes.Add(S_PFX_FOLD + iID.ToString(), "New Folder"); 
            nod.Name = S_PFX_FOLD + iID.ToString(); ;
            if (!nodX.IsExpanded)
            {
                nodX.Expand();
            }
            this.tvwControls.SelectedNode = nod;
            nod.BeginEdit();
        }

        private void OnAfterNodeEdit(object sender, NodeLabelEditEventArgs e)
        {
            // Label is null when the edit is cancelled, and an unchanged label needs no write.
            if (e.Label == null || e.Label == e.Node.Text)
            {
                return;
            }
            // Only folder nodes are written back. Renaming a root changes only the tree text.
            if (IsFolderNode(e.Node))
            {
                Recordset rsTB = null;
                int iID = GetIDFromNode(e.Node);
                // Scans the table row by row for the matching ID. If no row matches, nothing is
                // updated.
                rsTB = m_DBTeam.OpenTable("CtlFolders", RecordsetTypeEnum.dbOpenTable);
                rsTB.MoveFirst();
                while (!rsTB.EOF)
                {
                    if ((int)rsTB.Fields["ID"].Value == iID)
                    {
                        rsTB.Edit();
                        rsTB.Fields["Name"].Value = e.Label;
                        rsTB.Update((int)UpdateTypeEnum.dbUpdateRegular, false);
                        break;
                    }
                    rsTB.MoveNext();
                }
                rsTB.Close();
                rsTB = null;

            }
        }

        /// <summary>
        /// Drops the two-character prefix and parses the rest, so "A_15" gives 15. A key that does
        /// not parse gives 0.
        /// </summary>
        private int GetIDFromNode(TreeNode nodX)
        {
            int iID = 0;
            try
            {
                iID = Convert.ToInt32(nodX.Name.Substring(S_PFX_FOLD.Length)); 
            }
            catch
            {
            }
            return iID;
        }

        /// <summary>
        /// Returns true only for root nodes, whose keys start with "R_".
        /// </summary>
        private bool IsControlsFolderNode(TreeNode nodX)
        {
            if (nodX==null)
            {
                return false;
            }

            return nodX.Name.StartsWith(S_PFX_ROOT);
        }
       

        private bool IsFolderNode(TreeNode nodX)
        {
            if (nodX==null)
            {
                return false;
            }

            return nodX.Name.StartsWith(S_PFX_FOLD);
        }

        /// <summary>
        /// Returns true for keys starting with the item prefix.
        /// </summary>
        private bool IsControlNode(TreeNode nodX)
        {
            if (nodX == null)
            {
                return false;
            }

            return nodX.Name.StartsWith(S_PFX_ITEM);
        }

        /// <summary>
        /// Clearing the wrapper and the list drops properties chosen for the previous type. GetType
        /// resolves the assembly-qualified name from the combo box, and CreateInstance relies on
        /// the parameterless constructor that the load step required. Only browsable, writable
        /// properties are offered.
        /// </summary>
        private void btnAddControl_Click(object sender, EventArgs e)
        {
            this.m_Control.Clear();
            this.checkedListBox1.Items.Clear();
            
            Type t = System.Type.GetType(this.cmbControls.Text);
            object obj = System.Activator.CreateInstance(t);
            foreach (PropertyDescriptor pd in TypeDescriptor.GetProperties(obj))
            {
                if (pd.IsBrowsable && !pd.IsReadOnly)
                {
                    this.checkedListBox1.Items.Add(pd.Name);
                }
            }

        }

        /// <summary>
        /// Scans the assembly that defines Control for public concrete subclasses with a public
        /// parameterless constructor, since Add Control and Add create instances with none. Names
        /// are stored assembly-qualified so that Type.GetType can resolve them. Setting Sorted
        /// after filling sorts the items, and then the first one is selected.
        /// </summary>
        private void UIStdPropsForm_Load(object sender, EventArgs e)
        {
            System.Reflection.Assembly asm = typeof(Control).Assembly;
            bool bHasConstructor;
            foreach (Type t in asm.GetTypes())
            {
                if (t.IsPublic && t.IsClass && !t.IsAbstract && t.IsSubclassOf(typeof(Control)))
                {
                    // check if the the constructor is without parameters
                    bHasConstructor = false;
                    foreach (System.Reflection.ConstructorInfo ci in t.GetConstructors())
                    {
                        if (ci.GetParameters().GetLength(0) == 0)
                        {
                            bHasConstructor = true;
                            break;
                        }
                    }
                    if (bHasConstructor)
                    {
                       this.cmbControls.Items.Add(t.AssemblyQualifiedName);
                    }
                }
            }
            this.cmbControls.Sorted = true;
            if (this.cmbControls.Items.Count>0)
            {
                this.cmbControls.SelectedItem = this.cmbControls.Items[0];
            }
 
        }

        /// <summary>
        /// A fresh instance supplies each property's default value, and GetValue reads it into the
        /// wrapper shown in the grid.
        /// </summary>
        private void btnAddProp_Click(object sender, EventArgs e)
        {
            Type t = System.Type.GetType(this.cmbControls.Text);
            object obj = System.Activator.CreateInstance(t);
            
            PropertyDescriptor pd;
            PropertyWrapper pw;
            foreach (object oItem in this.checkedListBox1.CheckedItems)
            {
                // Find is case-sensitive and matches names listed for the type chosen at Add Control;
                // one the type now chosen lacks is skipped.
                pd = TypeDescriptor.GetProperties(obj).Find((string)oItem, false);
                if (pd == null)
                {
                    continue;
                }
                pw = new PropertyWrapper(pd, pd.GetValue(obj));
                this.m_Control.Add(pw);
            }

            // Refresh makes the grid show the wrapper's current property set.
            this.propGrid.Refresh();
        }

        private void btnRemoveProp_Click(object sender, EventArgs e)
        {
            string strPropertyName;
            GridItem oItem = propGrid.SelectedGridItem;
            // With no row selected (as in an empty grid) there is no item, or only the grid root.
            if (oItem == null || oItem.Parent == null)
            {
                return;
            }
            // Climbs from the selected row until its parent is the row labelled with
            // ControlWrapper's full type name. This way, selecting a nested sub-property removes
            // the top-level property it belongs to, found by its label.
            while (oItem.Parent.Label != typeof(ControlWrapper).FullName)
            {
                oItem= oItem.Parent;
            }
            strPropertyName = oItem.Label;

            this.m_Control.Remove(strPropertyName);

            this.propGrid.Refresh();
        }
        #endregion
   }
}
