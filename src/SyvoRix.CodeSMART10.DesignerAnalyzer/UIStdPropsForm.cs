/*
 * Lets a user collect standard property values for Windows Forms control types and keep named
 * folders of them in the CtlFolders table of a DAO database. Init stores the host objects and
 * binds the property grid to one ControlWrapper. ShowForm then builds the folder tree from the
 * database and shows the form modally, so Init must come first. The Load handler fills the combo
 * with control types. Add Control lists the chosen type's properties, and Add copies the checked
 * ones, with default values, into the wrapper. Tree node names carry a two-character prefix that
 * marks each node's kind, and folder nodes also carry their database row ID.
 */
namespace SyvoRix.CodeSMART10.DesignerAnalyzer {
    using System;
    using System.Windows.Forms;
    using EnvDTE80;
    using DraraRen;
    using System.ComponentModel;
    using System.Reflection;
    using System.Drawing.Design;
    using System.Windows.Forms.Design;
    using System.Resources;

    using DAO;
    public class UIStdPropsForm : System.Windows.Forms.Form {

        System.Windows.Forms.Button btnOK;
        System.Windows.Forms.TreeView tvwControls;
        System.Windows.Forms.Button btnAddFolder;
        System.Windows.Forms.Button btnRemoveFolder;
        System.Windows.Forms.Button btnRemoveControl;
        System.Windows.Forms.Button btnAddControl;
        System.Windows.Forms.ComboBox cmbControls;
        System.Windows.Forms.PropertyGrid propGrid;
        System.Windows.Forms.CheckedListBox checkedListBox1;
        System.Windows.Forms.Button btnAddProp;
        System.Windows.Forms.Button btnRemoveProp;
        System.ComponentModel.IContainer components;

        /// <summary>
        /// Host objects kept from Init until Shutdown sets them to null; LoadInformation and the
        /// folder handlers read and write through m_DBTeam.
        /// </summary>
        DTE2 m_dteMain;
        CAppSettings m_AppHKCU;
        DBEngine m_DBEngine;
        Workspace m_Workspace;
        Database m_DBTeam;

        /// <summary>
        /// The set of collected properties being edited; the grid displays it, and the add and
        /// remove property handlers change it.
        /// </summary>
        ControlWrapper m_Control;

        /// <summary>
        /// Node name prefixes: R_ for the root nodes, A_ for folders (followed by the CtlFolders
        /// ID) and B_ for items.
        /// </summary>
        const string S_PFX_ROOT = "R_";
        const string S_PFX_FOLD = "A_";
        const string S_PFX_ITEM = "B_";
        /// <summary>
        /// Only builds the child controls; nothing here touches the database.
        /// </summary>
        public UIStdPropsForm() {
            this.InitializeComponent();
        }

        /// <summary>
        /// Returns true on every call.
        /// </summary>
        public bool Init(DTE2 oDTE, CAppSettings oAppHKCU, DBEngine oDBEngine, Workspace oWorkspace, Database oDBTeam) {
            m_dteMain = oDTE;
            m_AppHKCU = oAppHKCU;
            m_DBEngine = oDBEngine;
            m_Workspace = oWorkspace;
            m_DBTeam = oDBTeam;

            m_Control = new ControlWrapper();
            // The grid stays bound to this one wrapper; later changes show through Refresh.
            propGrid.SelectedObject = m_Control;
            return true;
        }

        /// <summary>
        /// Init must have run first, since m_Control is dereferenced.
        /// </summary>
        public void Shutdown() {
            m_Control.Clear();
            m_Control = null;

            m_dteMain = null;
            m_AppHKCU = null;
            m_DBEngine = null;
            m_Workspace = null;
            m_DBTeam = null;
        }

        public int ShowForm() {
            this.LoadInformation();
            // Returns the DialogResult as its integer value.
            return (int)this.ShowDialog();
        }

        /// <summary>
        /// The button has no DialogResult of its own, so closing the modal form here ends
        /// ShowDialog in ShowForm.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e) {
            this.Close();
        }

        /// <summary>
        /// Builds two root nodes, "Designers" with no children and "Controls" with one child per
        /// property folder row.
        /// </summary>
        private void LoadInformation() {
            this.tvwControls.Nodes.Add(S_PFX_ROOT + "Designers", "Designers").Name = S_PFX_ROOT + "Designers";
            System.Windows.Forms.TreeNode trRoot = this.tvwControls.Nodes.Add(S_PFX_ROOT + "Controls", "Controls");
            trRoot.Name = S_PFX_ROOT + "Controls";
            // Re-fetched by key, which returns the first node with that name.
            trRoot = this.tvwControls.Nodes[S_PFX_ROOT + "Controls"];
            trRoot.Expand();

            // Only property-set folders are listed; the snapshot is read-only.
            Recordset rstQ = m_DBTeam.OpenRecordset("SELECT * FROM CtlFolders WHERE Kind = " + (int)CtlFolderTypes.CtlPropFolder,
                                RecordsetTypeEnum.dbOpenSnapshot, RecordsetOptionEnum.dbConsistent, LockTypeEnum.dbOptimistic);
            while (!rstQ.EOF) {
                int nID = (int)rstQ.Fields["ID"].Value;
                string sDisp = (string)rstQ.Fields["Name"].Value;
                // Key and Name both carry A_ plus the row ID, so key lookup and the prefix tests
                // agree.
                trRoot.Nodes.Add(S_PFX_FOLD + nID,sDisp).Name = S_PFX_FOLD + nID;

                rstQ.MoveNext();
            }
            rstQ.Close();
            rstQ = null;
        }

        /// <summary>
        /// Inserts a CtlFolders row named "New Folder", adds a matching tree node under the
        /// selected node's root and starts editing its label.
        /// </summary>
        private void btnAddFolder_Click(object sender, System.EventArgs e) {
            if (this.tvwControls.SelectedNode == null) {
                System.Windows.Forms.MessageBox.Show("No location selected for the new folder to be place to.", "CodeSMART", System.Windows.Forms.MessageBoxButtons.OK, 
                    System.Windows.Forms.MessageBoxIcon.Exclamation);
                return;
            }
            System.Windows.Forms.TreeNode trRoot = this.tvwControls.SelectedNode;
            // Walks up to the nearest R_ root, so a folder added while a folder is selected
            // becomes its sibling under that root.
            while (!IsControlsFolderNode(trRoot)) {
                trRoot = trRoot.Parent;
            }

            // A table-type recordset is opened because rows are added to it.
            Recordset rstFold = m_DBTeam.OpenTable("CtlFolders", RecordsetTypeEnum.dbOpenTable);
            rstFold.AddNew();
            rstFold.Fields["Name"].Value = "New Folder";
            rstFold.Fields["Kind"].Value = (int)CtlFolderTypes.CtlPropFolder;
            rstFold.Update();
            // Update leaves the row that was current before AddNew current; the new row is the last one.
            rstFold.MoveLast();
            // The ID is read back from the inserted row so the tree node can be named with it.
            int nID = (int)rstFold.Fields["ID"].Value;
            rstFold.Close();

            System.Windows.Forms.TreeNode trFold = trRoot.Nodes.Add(S_PFX_FOLD + nID, "New Folder");
            trFold.Name = S_PFX_FOLD + nID;
            if (!trRoot.IsExpanded) trRoot.Expand();

            // The new node is selected and put into label edit so the user names it at once;
            // OnAfterNodeEdit stores the name.
            this.tvwControls.SelectedNode = trFold;
            trFold.BeginEdit();
        }

        /// <summary>
        /// Handles AfterLabelEdit for every node in the tree, but only folder nodes reach the
        /// database.
        /// </summary>
        void OnAfterNodeEdit(object sender, NodeLabelEditEventArgs e) {
            // Label is null when the edit is cancelled; an unchanged label skips the database
            // write.
            if (e.Label == null || e.Label == e.Node.Text) return;

            // Only folder renames are stored; the root nodes are rebuilt with fixed text on every
            // LoadInformation.
            if (IsFolderNode(e.Node)) {
                // The row ID is recovered from the node's Name, not from its Text, which the user
                // edits.
                int nID = GetIDFromNode(e.Node);
                Recordset rstFold = m_DBTeam.OpenTable("CtlFolders", RecordsetTypeEnum.dbOpenTable);
                rstFold.MoveFirst();
                // Linear scan by ID; if no row matches, nothing is written.
                while (!rstFold.EOF) {
                    if ((int)rstFold.Fields["ID"].Value == nID) {
                        rstFold.Edit();
                        rstFold.Fields["Name"].Value = e.Label;
                        rstFold.Update();
                        break;
                    }
                    rstFold.MoveNext();
                }
                rstFold.Close();
                rstFold = null;
            }
        }

        /// <summary>
        /// Returns the number after the prefix in a node's Name, or 0 when that text is not a
        /// number.
        /// </summary>
        int GetIDFromNode(System.Windows.Forms.TreeNode nodX) {
            int nRet = 0;
            try {
                // All prefixes are two characters; a name that is not A_ followed by digits, such
                // as "R_Controls", yields 0.
                nRet = Convert.ToInt32(nodX.Name.Substring(S_PFX_FOLD.Length));
            }
            catch {
            }
            return nRet;
        }
        /// <summary>
        /// Tests for a root node; a null node gives false.
        /// </summary>
        bool IsControlsFolderNode(System.Windows.Forms.TreeNode nodX) {
            if (nodX == null)
                return false;
            else
                return nodX.Name.StartsWith(S_PFX_ROOT);
        }
        bool IsFolderNode(System.Windows.Forms.TreeNode nodX) {
            if (nodX == null)
                return false;
            else
                return nodX.Name.StartsWith(S_PFX_FOLD);
        }
        bool IsControlNode(System.Windows.Forms.TreeNode nodX) {
            if (nodX == null)
                return false;
            else
                return nodX.Name.StartsWith(S_PFX_ITEM);
        }

        /// <summary>
        /// Starts a new collection: the wrapper and the property list are cleared before the chosen
        /// type's properties are listed.
        /// </summary>
        private void btnAddControl_Click(object sender, EventArgs e) {
            m_Control.Clear();
            this.checkedListBox1.Items.Clear();

            //
            // specific type
            //
            Type tpeX = Type.GetType(this.cmbControls.Text);
            // Safe to construct without arguments because the load filter only lists types with a
            // public parameterless constructor.
            object objX = System.Activator.CreateInstance(tpeX);
            // Properties are read from an instance, not from the type, so the list matches what
            // the property grid would show for that control.
            PropertyDescriptorCollection prpCol = TypeDescriptor.GetProperties(objX);
            foreach (PropertyDescriptor prp in prpCol) {
                // Only browsable, writable properties are offered, since the collected values are
                // meant to be applied to controls.
                if (!prp.IsBrowsable || prp.IsReadOnly) continue;
                this.checkedListBox1.Items.Add(prp.Name);
            }
        }

        /// <summary>
        /// Fills the combo with every control type in the Windows Forms assembly that Add Control
        /// and Add can create.
        /// </summary>
        private void UIStdPropsForm_Load(object sender, EventArgs e) {
            Type[] assemblyTypes = typeof(System.Windows.Forms.Control).Assembly.GetTypes();
            foreach (Type t in assemblyTypes)
                if (t.IsPublic && t.IsClass && !t.IsAbstract && t.IsSubclassOf(typeof(System.Windows.Forms.Control))) {
                    bool foundConstructor = false;
                    // GetConstructors returns only public instance constructors.
                    ConstructorInfo[] candidateConstructors = t.GetConstructors();
                    foreach (ConstructorInfo c in candidateConstructors)
                        if (c.GetParameters().GetLength(0) == 0) { foundConstructor = true; break; }

                    // The assembly-qualified name lets Type.GetType in the button handlers resolve
                    // the type from the combo's Text.
                    if (foundConstructor) this.cmbControls.Items.Add(t.AssemblyQualifiedName);
                }
            // Setting Sorted after filling still sorts the existing items.
            cmbControls.Sorted = true;
            if (this.cmbControls.Items.Count > 0)
                cmbControls.SelectedItem = cmbControls.Items[0];
        }

        /// <summary>
        /// Copies each checked property, with its default value on a new instance of the chosen
        /// type, into the wrapper, then redraws the grid.
        /// </summary>
        private void btnAddProp_Click(object sender, EventArgs e) {
            //
            // specific type
            //
            Type tpeX = Type.GetType(this.cmbControls.Text);
            // A fresh instance supplies each property's default value for the wrapper.
            object objX = System.Activator.CreateInstance(tpeX);

            // Checking the same property twice across clicks calls Add again with the same
            // descriptor.
            foreach (object objI in this.checkedListBox1.CheckedItems) {
                // Case-sensitive lookup; the names were listed for the type chosen at Add Control, so
                // one the type now chosen lacks is skipped.
                PropertyDescriptor prc = TypeDescriptor.GetProperties(objX).Find(objI.ToString(), false);
                if (prc == null) continue;

                // The wrapper stores the descriptor together with the default value read from the
                // new instance.
                PropertyWrapper propW = new PropertyWrapper(prc, prc.GetValue(objX));
                m_Control.Add(propW);
            }
            this.propGrid.Refresh();
        }

        /// <summary>
        /// Removes the collected property under the grid's current selection.
        /// </summary>
        private void btnRemoveProp_Click(object sender, EventArgs e) {
            //
            // determine property name
            //
            GridItem dgItem = propGrid.SelectedGridItem;
            // With no row selected (as in an empty grid) there is no item, or only the grid root.
            if (dgItem == null || dgItem.Parent == null) return;
            // Climbs to the top-level item under the grid root (labelled with the ControlWrapper
            // type name), so selecting a nested sub-property still removes the whole collected
            // property.
            while (dgItem.Parent.Label != typeof(ControlWrapper).FullName)
                dgItem = dgItem.Parent;

            // The top-level label is the property name, which Remove uses as its key.
            string sLabel = dgItem.Label;
            m_Control.Remove(sLabel);
            this.propGrid.Refresh();
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing) {
            // Only managed components are released, and only when called from Dispose rather than
            // from a finalizer.
            if (disposing) {
                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates and places the controls and attaches handlers for Close, Add Folder, Add
        /// Control, the property Add and Remove buttons, the tree's AfterLabelEdit and the form's
        /// Load. LabelEdit on the tree lets BeginEdit in btnAddFolder_Click work. The combo's
        /// DropDownList style keeps its Text equal to one of the listed type names, which the
        /// handlers pass to Type.GetType.
        /// </summary>
        private void InitializeComponent() {
            this.btnOK = new System.Windows.Forms.Button();
            this.tvwControls = new System.Windows.Forms.TreeView();
            this.btnAddFolder = new System.Windows.Forms.Button();
            this.btnRemoveFolder = new System.Windows.Forms.Button();
            this.btnRemoveControl = new System.Windows.Forms.Button();
            this.btnAddControl = new System.Windows.Forms.Button();
            this.cmbControls = new System.Windows.Forms.ComboBox();
            this.propGrid = new System.Windows.Forms.PropertyGrid();
            this.checkedListBox1 = new System.Windows.Forms.CheckedListBox();
            this.btnAddProp = new System.Windows.Forms.Button();
            this.btnRemoveProp = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(540, 424);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 0;
            this.btnOK.Text = "&Close";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // tvwControls
            // 
            this.tvwControls.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)));
            this.tvwControls.LabelEdit = true;
            this.tvwControls.Location = new System.Drawing.Point(12, 12);
            this.tvwControls.Name = "tvwControls";
            this.tvwControls.Size = new System.Drawing.Size(269, 406);
            this.tvwControls.TabIndex = 1;
            this.tvwControls.AfterLabelEdit += new System.Windows.Forms.NodeLabelEditEventHandler(this.OnAfterNodeEdit);
            // 
            // btnAddFolder
            // 
            this.btnAddFolder.Location = new System.Drawing.Point(12, 424);
            this.btnAddFolder.Name = "btnAddFolder";
            this.btnAddFolder.Size = new System.Drawing.Size(67, 22);
            this.btnAddFolder.TabIndex = 3;
            this.btnAddFolder.Text = "Add Folder";
            this.btnAddFolder.UseVisualStyleBackColor = true;
            this.btnAddFolder.Click += new System.EventHandler(this.btnAddFolder_Click);
            // 
            // btnRemoveFolder
            // 
            this.btnRemoveFolder.Location = new System.Drawing.Point(85, 424);
            this.btnRemoveFolder.Name = "btnRemoveFolder";
            this.btnRemoveFolder.Size = new System.Drawing.Size(69, 22);
            this.btnRemoveFolder.TabIndex = 4;
            this.btnRemoveFolder.Text = "Remove";
            this.btnRemoveFolder.UseVisualStyleBackColor = true;
            // 
            // btnRemoveControl
            // 
            this.btnRemoveControl.Location = new System.Drawing.Point(546, 39);
            this.btnRemoveControl.Name = "btnRemoveControl";
            this.btnRemoveControl.Size = new System.Drawing.Size(69, 22);
            this.btnRemoveControl.TabIndex = 6;
            this.btnRemoveControl.Text = "Remove";
            this.btnRemoveControl.UseVisualStyleBackColor = true;
            // 
            // btnAddControl
            // 
            this.btnAddControl.Location = new System.Drawing.Point(302, 39);
            this.btnAddControl.Name = "btnAddControl";
            this.btnAddControl.Size = new System.Drawing.Size(73, 22);
            this.btnAddControl.TabIndex = 5;
            this.btnAddControl.Text = "Add Control";
            this.btnAddControl.UseVisualStyleBackColor = true;
            this.btnAddControl.Click += new System.EventHandler(this.btnAddControl_Click);
            // 
            // cmbControls
            // 
            this.cmbControls.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbControls.FormattingEnabled = true;
            this.cmbControls.Location = new System.Drawing.Point(302, 12);
            this.cmbControls.Name = "cmbControls";
            this.cmbControls.Size = new System.Drawing.Size(313, 21);
            this.cmbControls.TabIndex = 7;
            // 
            // propGrid
            // 
            this.propGrid.Location = new System.Drawing.Point(302, 209);
            this.propGrid.Name = "propGrid";
            this.propGrid.PropertySort = System.Windows.Forms.PropertySort.Alphabetical;
            this.propGrid.Size = new System.Drawing.Size(313, 209);
            this.propGrid.TabIndex = 8;
            this.propGrid.ToolbarVisible = false;
            // 
            // checkedListBox1
            // 
            this.checkedListBox1.FormattingEnabled = true;
            this.checkedListBox1.Location = new System.Drawing.Point(302, 76);
            this.checkedListBox1.Name = "checkedListBox1";
            this.checkedListBox1.Size = new System.Drawing.Size(313, 100);
            this.checkedListBox1.TabIndex = 9;
            // 
            // btnAddProp
            // 
            this.btnAddProp.Location = new System.Drawing.Point(302, 182);
            this.btnAddProp.Name = "btnAddProp";
            this.btnAddProp.Size = new System.Drawing.Size(62, 21);
            this.btnAddProp.TabIndex = 10;
            this.btnAddProp.Text = "Add";
            this.btnAddProp.UseVisualStyleBackColor = true;
            this.btnAddProp.Click += new System.EventHandler(this.btnAddProp_Click);
            // 
            // btnRemoveProp
            // 
            this.btnRemoveProp.Location = new System.Drawing.Point(553, 182);
            this.btnRemoveProp.Name = "btnRemoveProp";
            this.btnRemoveProp.Size = new System.Drawing.Size(62, 21);
            this.btnRemoveProp.TabIndex = 11;
            this.btnRemoveProp.Text = "Remove";
            this.btnRemoveProp.UseVisualStyleBackColor = true;
            this.btnRemoveProp.Click += new System.EventHandler(this.btnRemoveProp_Click);
            // 
            // UIStdPropsForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(627, 459);
            this.Controls.Add(this.btnRemoveProp);
            this.Controls.Add(this.btnAddProp);
            this.Controls.Add(this.checkedListBox1);
            this.Controls.Add(this.propGrid);
            this.Controls.Add(this.cmbControls);
            this.Controls.Add(this.btnRemoveControl);
            this.Controls.Add(this.btnAddControl);
            this.Controls.Add(this.btnRemoveFolder);
            this.Controls.Add(this.btnAddFolder);
            this.Controls.Add(this.tvwControls);
            this.Controls.Add(this.btnOK);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
                    ((byte)(0)));
            this.Name = "UIStdPropsForm";
            this.Text = "UI Standard Properties Manager";
            this.Load += new System.EventHandler(this.UIStdPropsForm_Load);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
