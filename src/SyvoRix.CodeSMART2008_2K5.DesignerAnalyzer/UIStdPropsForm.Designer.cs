using System.Windows.Forms;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    partial class UIStdPropsForm
    {
        private System.ComponentModel.IContainer components = null;

        private Button btnOK;
        private TreeView tvwControls;
        private Button btnAddFolder;
        private Button btnRemoveFolder;
        private Button btnRemoveControl;
        private Button btnAddControl;
        private ComboBox cmbControls;
        private PropertyGrid propGrid;
        private CheckedListBox checkedListBox1;
        private Button btnAddProp;
        private Button btnRemoveProp;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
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
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Name = "UIStdPropsForm";
            this.Text = "UI Standard Properties Manager - by CodeSMART";
            this.Load += new System.EventHandler(this.UIStdPropsForm_Load);
            this.ResumeLayout(false);

        }
    }
}
