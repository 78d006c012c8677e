Partial Class FCustomException
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtClassName = New System.Windows.Forms.TextBox
        Me.btnInsert = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbModifiers = New System.Windows.Forms.ComboBox
        Me.chkMessage = New System.Windows.Forms.CheckBox
        Me.chkFields = New System.Windows.Forms.CheckBox
        Me.cmbInherits = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Button
        Me.txtMessage = New System.Windows.Forms.TextBox
        Me.lstFields = New System.Windows.Forms.ListBox
        Me.chkSerialization = New System.Windows.Forms.CheckBox
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.btnRename = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.lblLabel4 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkEncloseTheInsertedTextInARegion = New System.Windows.Forms.CheckBox
        Me.lblLabel6 = New System.Windows.Forms.Label
        Me.chkGenerateComments = New System.Windows.Forms.CheckBox
        Me.frameTitle = New System.Windows.Forms.GroupBox
        Me.lblHint = New System.Windows.Forms.Label
        Me.lblStatic = New System.Windows.Forms.Label
        Me.lblExplanation = New System.Windows.Forms.Label
        Me.btnStandards = New System.Windows.Forms.Button
        Me.frameTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 100)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 14)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "&Modifier:"
        '
        'txtClassName
        '
        Me.txtClassName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClassName.Location = New System.Drawing.Point(118, 118)
        Me.txtClassName.Name = "txtClassName"
        Me.txtClassName.Size = New System.Drawing.Size(138, 21)
        Me.txtClassName.TabIndex = 5
        Me.txtClassName.Text = ""
        '
        'btnInsert
        '
        Me.btnInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInsert.BackColor = System.Drawing.SystemColors.Control
        Me.btnInsert.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnInsert.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInsert.Location = New System.Drawing.Point(307, 442)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(66, 24)
        Me.btnInsert.TabIndex = 22
        Me.btnInsert.Text = "&Insert >>"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(379, 442)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(66, 24)
        Me.btnCancel.TabIndex = 23
        Me.btnCancel.Text = "&Cancel"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(118, 100)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(115, 14)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Exception class &name:"
        '
        'cmbModifiers
        '
        Me.cmbModifiers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModifiers.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbModifiers.Location = New System.Drawing.Point(10, 118)
        Me.cmbModifiers.Name = "cmbModifiers"
        Me.cmbModifiers.Size = New System.Drawing.Size(100, 21)
        Me.cmbModifiers.TabIndex = 25
        '
        'chkMessage
        '
        Me.chkMessage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkMessage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMessage.Location = New System.Drawing.Point(10, 152)
        Me.chkMessage.Name = "chkMessage"
        Me.chkMessage.Size = New System.Drawing.Size(186, 19)
        Me.chkMessage.TabIndex = 8
        Me.chkMessage.Text = "Has a constant messa&ge"
        '
        'chkFields
        '
        Me.chkFields.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkFields.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkFields.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFields.Location = New System.Drawing.Point(10, 224)
        Me.chkFields.Name = "chkFields"
        Me.chkFields.Size = New System.Drawing.Size(151, 19)
        Me.chkFields.TabIndex = 10
        Me.chkFields.Text = "Has additional fie&lds"
        '
        'cmbInherits
        '
        Me.cmbInherits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbInherits.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbInherits.Location = New System.Drawing.Point(264, 118)
        Me.cmbInherits.Name = "cmbInherits"
        Me.cmbInherits.Size = New System.Drawing.Size(180, 21)
        Me.cmbInherits.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(266, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 14)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Inherits &from:"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelp.Location = New System.Drawing.Point(6, 442)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(66, 24)
        Me.btnHelp.TabIndex = 20
        Me.btnHelp.Text = "&Help"
        '
        'txtMessage
        '
        Me.txtMessage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMessage.Enabled = False
        Me.txtMessage.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMessage.Location = New System.Drawing.Point(24, 174)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMessage.Size = New System.Drawing.Size(420, 36)
        Me.txtMessage.TabIndex = 9
        Me.txtMessage.Text = ""
        '
        'lstFields
        '
        Me.lstFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstFields.Enabled = False
        Me.lstFields.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFields.IntegralHeight = False
        Me.lstFields.Location = New System.Drawing.Point(26, 246)
        Me.lstFields.Name = "lstFields"
        Me.lstFields.Size = New System.Drawing.Size(356, 81)
        Me.lstFields.TabIndex = 11
        '
        'chkSerialization
        '
        Me.chkSerialization.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSerialization.Checked = True
        Me.chkSerialization.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSerialization.Enabled = False
        Me.chkSerialization.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSerialization.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSerialization.Location = New System.Drawing.Point(26, 334)
        Me.chkSerialization.Name = "chkSerialization"
        Me.chkSerialization.Size = New System.Drawing.Size(328, 16)
        Me.chkSerialization.TabIndex = 15
        Me.chkSerialization.Text = "Add &serialization and deserialization code for these fields"
        '
        'cmdRemove
        '
        Me.cmdRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRemove.Enabled = False
        Me.cmdRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRemove.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemove.Location = New System.Drawing.Point(388, 304)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(56, 22)
        Me.cmdRemove.TabIndex = 14
        Me.cmdRemove.Text = "&Delete"
        '
        'btnRename
        '
        Me.btnRename.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRename.Enabled = False
        Me.btnRename.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRename.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRename.Location = New System.Drawing.Point(388, 276)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.Size = New System.Drawing.Size(56, 22)
        Me.btnRename.TabIndex = 13
        Me.btnRename.Text = "Edi&t"
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Enabled = False
        Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.Location = New System.Drawing.Point(388, 246)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(56, 22)
        Me.cmdAdd.TabIndex = 12
        Me.cmdAdd.Text = "&Add"
        '
        'lblLabel4
        '
        Me.lblLabel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLabel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLabel4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel4.Location = New System.Drawing.Point(-10, 434)
        Me.lblLabel4.Name = "lblLabel4"
        Me.lblLabel4.Size = New System.Drawing.Size(590, 2)
        Me.lblLabel4.TabIndex = 19
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 364)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 14)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Code insertion options:"
        '
        'chkEncloseTheInsertedTextInARegion
        '
        Me.chkEncloseTheInsertedTextInARegion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkEncloseTheInsertedTextInARegion.Checked = True
        Me.chkEncloseTheInsertedTextInARegion.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEncloseTheInsertedTextInARegion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEncloseTheInsertedTextInARegion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEncloseTheInsertedTextInARegion.Location = New System.Drawing.Point(10, 408)
        Me.chkEncloseTheInsertedTextInARegion.Name = "chkEncloseTheInsertedTextInARegion"
        Me.chkEncloseTheInsertedTextInARegion.Size = New System.Drawing.Size(356, 18)
        Me.chkEncloseTheInsertedTextInARegion.TabIndex = 18
        Me.chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
        '
        'lblLabel6
        '
        Me.lblLabel6.AutoSize = True
        Me.lblLabel6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel6.Location = New System.Drawing.Point(8, 78)
        Me.lblLabel6.Name = "lblLabel6"
        Me.lblLabel6.Size = New System.Drawing.Size(144, 14)
        Me.lblLabel6.TabIndex = 3
        Me.lblLabel6.Text = "Exception class settings:"
        '
        'chkGenerateComments
        '
        Me.chkGenerateComments.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkGenerateComments.Checked = True
        Me.chkGenerateComments.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGenerateComments.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkGenerateComments.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGenerateComments.Location = New System.Drawing.Point(10, 384)
        Me.chkGenerateComments.Name = "chkGenerateComments"
        Me.chkGenerateComments.Size = New System.Drawing.Size(353, 24)
        Me.chkGenerateComments.TabIndex = 17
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
        Me.frameTitle.Size = New System.Drawing.Size(514, 77)
        Me.frameTitle.TabIndex = 0
        Me.frameTitle.TabStop = False
        '
        'lblHint
        '
        Me.lblHint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHint.Location = New System.Drawing.Point(41, 43)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(413, 28)
        Me.lblHint.TabIndex = 2
        Me.lblHint.Text = "Enter here a valid name for the exception class. You may use the 'Exception' suff" & _
            "ix for standard purposes."
        '
        'lblStatic
        '
        Me.lblStatic.AutoSize = True
        Me.lblStatic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatic.Location = New System.Drawing.Point(10, 43)
        Me.lblStatic.Name = "lblStatic"
        Me.lblStatic.Size = New System.Drawing.Size(32, 14)
        Me.lblStatic.TabIndex = 1
        Me.lblStatic.Text = "Hint:"
        '
        'lblExplanation
        '
        Me.lblExplanation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblExplanation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExplanation.Location = New System.Drawing.Point(10, 13)
        Me.lblExplanation.Name = "lblExplanation"
        Me.lblExplanation.Size = New System.Drawing.Size(442, 29)
        Me.lblExplanation.TabIndex = 0
        Me.lblExplanation.Text = "This wizard will generate the code that is necessary to implement a custom except" & _
            "ion class based on existing types provided by the framework."
        '
        'btnStandards
        '
        Me.btnStandards.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStandards.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStandards.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStandards.Location = New System.Drawing.Point(78, 442)
        Me.btnStandards.Name = "btnStandards"
        Me.btnStandards.Size = New System.Drawing.Size(66, 24)
        Me.btnStandards.TabIndex = 21
        Me.btnStandards.Text = "&Standards"
        '
        'FCustomException
        '
        Me.AcceptButton = Me.btnInsert
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(451, 472)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnStandards, Me.frameTitle, Me.chkGenerateComments, Me.lblLabel6, Me.Label4, Me.Label3, Me.Label2, Me.Label1, Me.chkEncloseTheInsertedTextInARegion, Me.lblLabel4, Me.cmdRemove, Me.btnRename, Me.cmdAdd, Me.lstFields, Me.chkSerialization, Me.txtMessage, Me.btnHelp, Me.cmbInherits, Me.chkFields, Me.chkMessage, Me.cmbModifiers, Me.btnCancel, Me.btnInsert, Me.txtClassName})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FCustomException"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Insert Custom Exception Class"
        Me.frameTitle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblLabel6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtClassName As System.Windows.Forms.TextBox
    Friend WithEvents frameTitle As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblStatic As System.Windows.Forms.Label
    Friend WithEvents btnStandards As System.Windows.Forms.Button
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents btnRename As System.Windows.Forms.Button
    Friend WithEvents chkEncloseTheInsertedTextInARegion As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenerateComments As System.Windows.Forms.CheckBox
    Friend WithEvents lblLabel4 As System.Windows.Forms.Label
    Friend WithEvents chkSerialization As System.Windows.Forms.CheckBox
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents btnInsert As System.Windows.Forms.Button
    Friend WithEvents lstFields As System.Windows.Forms.ListBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cmbInherits As System.Windows.Forms.ComboBox
    Friend WithEvents cmbModifiers As System.Windows.Forms.ComboBox
    Friend WithEvents chkMessage As System.Windows.Forms.CheckBox
    Friend WithEvents chkFields As System.Windows.Forms.CheckBox

End Class
