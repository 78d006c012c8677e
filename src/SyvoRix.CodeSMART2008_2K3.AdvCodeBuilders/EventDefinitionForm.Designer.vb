Partial Class EventDefinitionForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnStandards As System.Windows.Forms.Button
    Friend WithEvents ckbExplicit As System.Windows.Forms.CheckBox
    Friend WithEvents lblLabel4 As System.Windows.Forms.Label
    Friend WithEvents lstArgs As System.Windows.Forms.ListBox
    Friend WithEvents lblLabel3 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents frameTitle As System.Windows.Forms.GroupBox
    Friend WithEvents txtEventName As System.Windows.Forms.TextBox
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents lblStatic As System.Windows.Forms.Label
    Friend WithEvents chkArgs As System.Windows.Forms.CheckBox
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents cmdInsert As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkGenerateComments As System.Windows.Forms.CheckBox
    Friend WithEvents chkEncloseTheInsertedTextInARegion As System.Windows.Forms.CheckBox
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents btnRename As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdInsert = New System.Windows.Forms.Button
        Me.chkArgs = New System.Windows.Forms.CheckBox
        Me.ckbExplicit = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtEventName = New System.Windows.Forms.TextBox
        Me.lstArgs = New System.Windows.Forms.ListBox
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.btnRename = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.lblLabel4 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkEncloseTheInsertedTextInARegion = New System.Windows.Forms.CheckBox
        Me.lblLabel3 = New System.Windows.Forms.Label
        Me.chkGenerateComments = New System.Windows.Forms.CheckBox
        Me.frameTitle = New System.Windows.Forms.GroupBox
        Me.lblHint = New System.Windows.Forms.Label
        Me.lblStatic = New System.Windows.Forms.Label
        Me.lblExplanation = New System.Windows.Forms.Label
        Me.btnStandards = New System.Windows.Forms.Button
        Me.frameTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(6, 360)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(66, 24)
        Me.cmdHelp.TabIndex = 15
        Me.cmdHelp.Text = "&Help"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(315, 360)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(66, 24)
        Me.cmdCancel.TabIndex = 18
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdInsert
        '
        Me.cmdInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInsert.Enabled = False
        Me.cmdInsert.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdInsert.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsert.Location = New System.Drawing.Point(243, 360)
        Me.cmdInsert.Name = "cmdInsert"
        Me.cmdInsert.Size = New System.Drawing.Size(66, 24)
        Me.cmdInsert.TabIndex = 17
        Me.cmdInsert.Text = "&Insert >>"
        '
        'chkArgs
        '
        Me.chkArgs.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkArgs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkArgs.Location = New System.Drawing.Point(14, 132)
        Me.chkArgs.Name = "chkArgs"
        Me.chkArgs.Size = New System.Drawing.Size(154, 18)
        Me.chkArgs.TabIndex = 3
        Me.chkArgs.Text = "Custom ar&guments"
        '
        'ckbExplicit
        '
        Me.ckbExplicit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ckbExplicit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ckbExplicit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbExplicit.Location = New System.Drawing.Point(14, 248)
        Me.ckbExplicit.Name = "ckbExplicit"
        Me.ckbExplicit.Size = New System.Drawing.Size(354, 18)
        Me.ckbExplicit.TabIndex = 11
        Me.ckbExplicit.Text = "Generate explicit i&mplementation code"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 14)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Event settings:"
        '
        'txtEventName
        '
        Me.txtEventName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEventName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEventName.Location = New System.Drawing.Point(80, 101)
        Me.txtEventName.Name = "txtEventName"
        Me.txtEventName.Size = New System.Drawing.Size(299, 21)
        Me.txtEventName.TabIndex = 2
        Me.txtEventName.Text = "MyEvent"
        '
        'lstArgs
        '
        Me.lstArgs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstArgs.Enabled = False
        Me.lstArgs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstArgs.IntegralHeight = False
        Me.lstArgs.Location = New System.Drawing.Point(30, 156)
        Me.lstArgs.Name = "lstArgs"
        Me.lstArgs.Size = New System.Drawing.Size(288, 79)
        Me.lstArgs.TabIndex = 4
        '
        'cmdRemove
        '
        Me.cmdRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRemove.Enabled = False
        Me.cmdRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRemove.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemove.Location = New System.Drawing.Point(324, 211)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(56, 22)
        Me.cmdRemove.TabIndex = 10
        Me.cmdRemove.Text = "&Delete"
        '
        'btnRename
        '
        Me.btnRename.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRename.Enabled = False
        Me.btnRename.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRename.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRename.Location = New System.Drawing.Point(324, 183)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.Size = New System.Drawing.Size(56, 22)
        Me.btnRename.TabIndex = 9
        Me.btnRename.Text = "Edi&t"
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Enabled = False
        Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.Location = New System.Drawing.Point(324, 155)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(56, 22)
        Me.cmdAdd.TabIndex = 8
        Me.cmdAdd.Text = "&Add"
        '
        'lblLabel4
        '
        Me.lblLabel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLabel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLabel4.Location = New System.Drawing.Point(-8, 351)
        Me.lblLabel4.Name = "lblLabel4"
        Me.lblLabel4.Size = New System.Drawing.Size(599, 2)
        Me.lblLabel4.TabIndex = 19
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 281)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 14)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Code insertion options:"
        '
        'chkEncloseTheInsertedTextInARegion
        '
        Me.chkEncloseTheInsertedTextInARegion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkEncloseTheInsertedTextInARegion.Checked = True
        Me.chkEncloseTheInsertedTextInARegion.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEncloseTheInsertedTextInARegion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEncloseTheInsertedTextInARegion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEncloseTheInsertedTextInARegion.Location = New System.Drawing.Point(14, 324)
        Me.chkEncloseTheInsertedTextInARegion.Name = "chkEncloseTheInsertedTextInARegion"
        Me.chkEncloseTheInsertedTextInARegion.Size = New System.Drawing.Size(356, 18)
        Me.chkEncloseTheInsertedTextInARegion.TabIndex = 14
        Me.chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #region / #endregion"
        '
        'lblLabel3
        '
        Me.lblLabel3.AutoSize = True
        Me.lblLabel3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel3.Location = New System.Drawing.Point(12, 104)
        Me.lblLabel3.Name = "lblLabel3"
        Me.lblLabel3.Size = New System.Drawing.Size(68, 14)
        Me.lblLabel3.TabIndex = 1
        Me.lblLabel3.Text = "Event &name:"
        '
        'chkGenerateComments
        '
        Me.chkGenerateComments.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkGenerateComments.Checked = True
        Me.chkGenerateComments.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGenerateComments.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkGenerateComments.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGenerateComments.Location = New System.Drawing.Point(14, 299)
        Me.chkGenerateComments.Name = "chkGenerateComments"
        Me.chkGenerateComments.Size = New System.Drawing.Size(353, 24)
        Me.chkGenerateComments.TabIndex = 13
        Me.chkGenerateComments.Text = "Generate &XML comments"
        '
        'frameTitle
        '
        Me.frameTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frameTitle.BackColor = System.Drawing.SystemColors.Window
        Me.frameTitle.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblHint, Me.lblStatic, Me.lblExplanation})
        Me.frameTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameTitle.Location = New System.Drawing.Point(-2, -8)
        Me.frameTitle.Name = "frameTitle"
        Me.frameTitle.Size = New System.Drawing.Size(427, 76)
        Me.frameTitle.TabIndex = 12
        Me.frameTitle.TabStop = False
        '
        'lblHint
        '
        Me.lblHint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHint.Location = New System.Drawing.Point(41, 43)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(339, 28)
        Me.lblHint.TabIndex = 7
        Me.lblHint.Text = "Enter here a valid name for the new event."
        '
        'lblStatic
        '
        Me.lblStatic.AutoSize = True
        Me.lblStatic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatic.Location = New System.Drawing.Point(10, 43)
        Me.lblStatic.Name = "lblStatic"
        Me.lblStatic.Size = New System.Drawing.Size(32, 14)
        Me.lblStatic.TabIndex = 6
        Me.lblStatic.Text = "Hint:"
        '
        'lblExplanation
        '
        Me.lblExplanation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblExplanation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExplanation.Location = New System.Drawing.Point(10, 13)
        Me.lblExplanation.Name = "lblExplanation"
        Me.lblExplanation.Size = New System.Drawing.Size(383, 29)
        Me.lblExplanation.TabIndex = 0
        Me.lblExplanation.Text = "This wizard will generate the code that is necessary to implement an event in C#."
        '
        'btnStandards
        '
        Me.btnStandards.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStandards.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStandards.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStandards.Location = New System.Drawing.Point(78, 360)
        Me.btnStandards.Name = "btnStandards"
        Me.btnStandards.Size = New System.Drawing.Size(66, 24)
        Me.btnStandards.TabIndex = 16
        Me.btnStandards.Text = "&Standards"
        '
        'EventDefinitionForm
        '
        Me.AcceptButton = Me.cmdInsert
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(387, 390)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnStandards, Me.frameTitle, Me.chkGenerateComments, Me.Label4, Me.Label2, Me.lblLabel3, Me.chkEncloseTheInsertedTextInARegion, Me.lblLabel4, Me.lstArgs, Me.cmdRemove, Me.btnRename, Me.cmdAdd, Me.txtEventName, Me.ckbExplicit, Me.chkArgs, Me.cmdHelp, Me.cmdCancel, Me.cmdInsert})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EventDefinitionForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Implement C# Event Definition Code"
        Me.frameTitle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
