Partial Class FObjectSerialization
   Inherits System.Windows.Forms.Form

   'Form overrides dispose to clean up the component list.
   Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
   Friend WithEvents Label1 As System.Windows.Forms.Label
   Friend WithEvents cklbFields As System.Windows.Forms.CheckedListBox
   Friend WithEvents cmdHelp As System.Windows.Forms.Button
   Friend WithEvents cmdCancel As System.Windows.Forms.Button
   Friend WithEvents cmdInsert As System.Windows.Forms.Button
   Friend WithEvents ckbSerialization As System.Windows.Forms.CheckBox
   Friend WithEvents ckbDeserialization As System.Windows.Forms.CheckBox
   Friend WithEvents lblLabel2 As System.Windows.Forms.Label
   Friend WithEvents lblSerializationDeserialization As System.Windows.Forms.Label
   Friend WithEvents Label2 As System.Windows.Forms.Label
   Friend WithEvents chkEncloseTheInsertedTextInARegion As System.Windows.Forms.CheckBox
   Friend WithEvents lblTypeHasNoFields As System.Windows.Forms.Label
   Friend WithEvents chkGenerateComments As System.Windows.Forms.CheckBox
   Friend WithEvents lblStatic As System.Windows.Forms.Label
   Friend WithEvents lblHint As System.Windows.Forms.Label
   Friend WithEvents frameTitle As System.Windows.Forms.GroupBox
   Friend WithEvents lblExplanation As System.Windows.Forms.Label
   Friend WithEvents llbAllOn As System.Windows.Forms.LinkLabel
   Friend WithEvents llbAllOff As System.Windows.Forms.LinkLabel
   Friend WithEvents btnStandards As System.Windows.Forms.Button

   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Me.Label1 = New System.Windows.Forms.Label()
      Me.cklbFields = New System.Windows.Forms.CheckedListBox()
      Me.cmdHelp = New System.Windows.Forms.Button()
      Me.cmdCancel = New System.Windows.Forms.Button()
      Me.cmdInsert = New System.Windows.Forms.Button()
      Me.ckbSerialization = New System.Windows.Forms.CheckBox()
      Me.ckbDeserialization = New System.Windows.Forms.CheckBox()
      Me.lblLabel2 = New System.Windows.Forms.Label()
      Me.lblSerializationDeserialization = New System.Windows.Forms.Label()
      Me.Label2 = New System.Windows.Forms.Label()
      Me.chkEncloseTheInsertedTextInARegion = New System.Windows.Forms.CheckBox()
      Me.lblTypeHasNoFields = New System.Windows.Forms.Label()
      Me.chkGenerateComments = New System.Windows.Forms.CheckBox()
      Me.frameTitle = New System.Windows.Forms.GroupBox()
      Me.lblHint = New System.Windows.Forms.Label()
      Me.lblStatic = New System.Windows.Forms.Label()
      Me.lblExplanation = New System.Windows.Forms.Label()
      Me.llbAllOff = New System.Windows.Forms.LinkLabel()
      Me.llbAllOn = New System.Windows.Forms.LinkLabel()
      Me.btnStandards = New System.Windows.Forms.Button()
      Me.frameTitle.SuspendLayout()
      Me.SuspendLayout()
      '
      'Label1
      '
      Me.Label1.AutoSize = True
      Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label1.Location = New System.Drawing.Point(8, 74)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(326, 13)
      Me.Label1.TabIndex = 3
      Me.Label1.Text = "Check below &which fields/properties should be persisted:"
      '
      'cklbFields
      '
      Me.cklbFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                  Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
      Me.cklbFields.CheckOnClick = True
      Me.cklbFields.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.cklbFields.IntegralHeight = False
      Me.cklbFields.Location = New System.Drawing.Point(9, 92)
      Me.cklbFields.Name = "cklbFields"
      Me.cklbFields.Size = New System.Drawing.Size(431, 98)
      Me.cklbFields.TabIndex = 4
      '
      'cmdHelp
      '
      Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.cmdHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.cmdHelp.Location = New System.Drawing.Point(6, 336)
      Me.cmdHelp.Name = "cmdHelp"
      Me.cmdHelp.Size = New System.Drawing.Size(66, 23)
      Me.cmdHelp.TabIndex = 13
      Me.cmdHelp.Text = "&Help"
      '
      'cmdCancel
      '
      Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
      Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.cmdCancel.Location = New System.Drawing.Point(378, 336)
      Me.cmdCancel.Name = "cmdCancel"
      Me.cmdCancel.Size = New System.Drawing.Size(66, 23)
      Me.cmdCancel.TabIndex = 16
      Me.cmdCancel.Text = "&Cancel"
      '
      'cmdInsert
      '
      Me.cmdInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cmdInsert.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.cmdInsert.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.cmdInsert.Location = New System.Drawing.Point(306, 336)
      Me.cmdInsert.Name = "cmdInsert"
      Me.cmdInsert.Size = New System.Drawing.Size(66, 23)
      Me.cmdInsert.TabIndex = 15
      Me.cmdInsert.Text = "&Insert >>"
      '
      'ckbSerialization
      '
      Me.ckbSerialization.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.ckbSerialization.Checked = True
      Me.ckbSerialization.CheckState = System.Windows.Forms.CheckState.Checked
      Me.ckbSerialization.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.ckbSerialization.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ckbSerialization.Location = New System.Drawing.Point(10, 239)
      Me.ckbSerialization.Name = "ckbSerialization"
      Me.ckbSerialization.Size = New System.Drawing.Size(311, 15)
      Me.ckbSerialization.TabIndex = 8
      Me.ckbSerialization.Text = "Add the GetObjectData &serialization method (i.e. ""write"")"
      '
      'ckbDeserialization
      '
      Me.ckbDeserialization.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.ckbDeserialization.Checked = True
      Me.ckbDeserialization.CheckState = System.Windows.Forms.CheckState.Checked
      Me.ckbDeserialization.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.ckbDeserialization.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ckbDeserialization.Location = New System.Drawing.Point(10, 219)
      Me.ckbDeserialization.Name = "ckbDeserialization"
      Me.ckbDeserialization.Size = New System.Drawing.Size(283, 16)
      Me.ckbDeserialization.TabIndex = 7
      Me.ckbDeserialization.Text = "Add &deserialization constructor (i.e. ""read"")"
      '
      'lblLabel2
      '
      Me.lblLabel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.lblLabel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.lblLabel2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblLabel2.Location = New System.Drawing.Point(-8, 329)
      Me.lblLabel2.Name = "lblLabel2"
      Me.lblLabel2.Size = New System.Drawing.Size(463, 2)
      Me.lblLabel2.TabIndex = 12
      '
      'lblSerializationDeserialization
      '
      Me.lblSerializationDeserialization.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.lblSerializationDeserialization.AutoSize = True
      Me.lblSerializationDeserialization.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblSerializationDeserialization.Location = New System.Drawing.Point(8, 200)
      Me.lblSerializationDeserialization.Name = "lblSerializationDeserialization"
      Me.lblSerializationDeserialization.Size = New System.Drawing.Size(208, 13)
      Me.lblSerializationDeserialization.TabIndex = 6
      Me.lblSerializationDeserialization.Text = "Serialization and/or deserialization:"
      '
      'Label2
      '
      Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.Label2.AutoSize = True
      Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label2.Location = New System.Drawing.Point(8, 265)
      Me.Label2.Name = "Label2"
      Me.Label2.Size = New System.Drawing.Size(136, 13)
      Me.Label2.TabIndex = 9
      Me.Label2.Text = "Code insertion options:"
      '
      'chkEncloseTheInsertedTextInARegion
      '
      Me.chkEncloseTheInsertedTextInARegion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.chkEncloseTheInsertedTextInARegion.Checked = True
      Me.chkEncloseTheInsertedTextInARegion.CheckState = System.Windows.Forms.CheckState.Checked
      Me.chkEncloseTheInsertedTextInARegion.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.chkEncloseTheInsertedTextInARegion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.chkEncloseTheInsertedTextInARegion.Location = New System.Drawing.Point(10, 303)
      Me.chkEncloseTheInsertedTextInARegion.Name = "chkEncloseTheInsertedTextInARegion"
      Me.chkEncloseTheInsertedTextInARegion.Size = New System.Drawing.Size(325, 17)
      Me.chkEncloseTheInsertedTextInARegion.TabIndex = 11
      Me.chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
      '
      'lblTypeHasNoFields
      '
      Me.lblTypeHasNoFields.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                  Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.lblTypeHasNoFields.BackColor = System.Drawing.SystemColors.Window
      Me.lblTypeHasNoFields.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.lblTypeHasNoFields.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblTypeHasNoFields.ForeColor = System.Drawing.SystemColors.ControlDark
      Me.lblTypeHasNoFields.Location = New System.Drawing.Point(9, 93)
      Me.lblTypeHasNoFields.Name = "lblTypeHasNoFields"
      Me.lblTypeHasNoFields.Size = New System.Drawing.Size(428, 95)
      Me.lblTypeHasNoFields.TabIndex = 5
      Me.lblTypeHasNoFields.Text = "[This type contains no custom fields. There is no reason to implement custom obje" & _
          "ct serialization and/or deserialization.]"
      Me.lblTypeHasNoFields.Visible = False
      '
      'chkGenerateComments
      '
      Me.chkGenerateComments.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.chkGenerateComments.Checked = True
      Me.chkGenerateComments.CheckState = System.Windows.Forms.CheckState.Checked
      Me.chkGenerateComments.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.chkGenerateComments.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.chkGenerateComments.Location = New System.Drawing.Point(10, 281)
      Me.chkGenerateComments.Name = "chkGenerateComments"
      Me.chkGenerateComments.Size = New System.Drawing.Size(353, 22)
      Me.chkGenerateComments.TabIndex = 10
      Me.chkGenerateComments.Text = "Generate &XML comments"
      '
      'frameTitle
      '
      Me.frameTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.frameTitle.BackColor = System.Drawing.SystemColors.Window
      Me.frameTitle.Controls.Add(Me.lblHint)
      Me.frameTitle.Controls.Add(Me.lblStatic)
      Me.frameTitle.Controls.Add(Me.lblExplanation)
      Me.frameTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.frameTitle.Location = New System.Drawing.Point(-2, -7)
      Me.frameTitle.Name = "frameTitle"
      Me.frameTitle.Size = New System.Drawing.Size(466, 73)
      Me.frameTitle.TabIndex = 0
      Me.frameTitle.TabStop = False
      '
      'lblHint
      '
      Me.lblHint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.lblHint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblHint.Location = New System.Drawing.Point(41, 40)
      Me.lblHint.Name = "lblHint"
      Me.lblHint.Size = New System.Drawing.Size(407, 26)
      Me.lblHint.TabIndex = 2
      Me.lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
      '
      'lblStatic
      '
      Me.lblStatic.AutoSize = True
      Me.lblStatic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblStatic.Location = New System.Drawing.Point(10, 40)
      Me.lblStatic.Name = "lblStatic"
      Me.lblStatic.Size = New System.Drawing.Size(33, 13)
      Me.lblStatic.TabIndex = 1
      Me.lblStatic.Text = "Hint:"
      '
      'lblExplanation
      '
      Me.lblExplanation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.lblExplanation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblExplanation.Location = New System.Drawing.Point(10, 12)
      Me.lblExplanation.Name = "lblExplanation"
      Me.lblExplanation.Size = New System.Drawing.Size(436, 27)
      Me.lblExplanation.TabIndex = 0
      Me.lblExplanation.Text = "This wizard will generate the code that is necessary to implement serialization an" & _
          "d deserialization for the active type."
      '
      'llbAllOff
      '
      Me.llbAllOff.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.llbAllOff.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.llbAllOff.Location = New System.Drawing.Point(406, 75)
      Me.llbAllOff.Name = "llbAllOff"
      Me.llbAllOff.Size = New System.Drawing.Size(37, 15)
      Me.llbAllOff.TabIndex = 18
      Me.llbAllOff.TabStop = True
      Me.llbAllOff.Text = "All Off"
      '
      'llbAllOn
      '
      Me.llbAllOn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.llbAllOn.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.llbAllOn.Location = New System.Drawing.Point(368, 75)
      Me.llbAllOn.Name = "llbAllOn"
      Me.llbAllOn.Size = New System.Drawing.Size(37, 15)
      Me.llbAllOn.TabIndex = 17
      Me.llbAllOn.TabStop = True
      Me.llbAllOn.Text = "All On"
      '
      'btnStandards
      '
      Me.btnStandards.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.btnStandards.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.btnStandards.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.btnStandards.Location = New System.Drawing.Point(78, 336)
      Me.btnStandards.Name = "btnStandards"
      Me.btnStandards.Size = New System.Drawing.Size(66, 23)
      Me.btnStandards.TabIndex = 14
      Me.btnStandards.Text = "&Standards"
      '
      'FObjectSerialization
      '
      Me.AcceptButton = Me.cmdInsert
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
      Me.CancelButton = Me.cmdCancel
      Me.ClientSize = New System.Drawing.Size(449, 364)
      Me.Controls.Add(Me.btnStandards)
      Me.Controls.Add(Me.lblTypeHasNoFields)
      Me.Controls.Add(Me.cklbFields)
      Me.Controls.Add(Me.llbAllOff)
      Me.Controls.Add(Me.llbAllOn)
      Me.Controls.Add(Me.frameTitle)
      Me.Controls.Add(Me.chkGenerateComments)
      Me.Controls.Add(Me.Label2)
      Me.Controls.Add(Me.lblSerializationDeserialization)
      Me.Controls.Add(Me.Label1)
      Me.Controls.Add(Me.chkEncloseTheInsertedTextInARegion)
      Me.Controls.Add(Me.lblLabel2)
      Me.Controls.Add(Me.ckbDeserialization)
      Me.Controls.Add(Me.ckbSerialization)
      Me.Controls.Add(Me.cmdHelp)
      Me.Controls.Add(Me.cmdCancel)
      Me.Controls.Add(Me.cmdInsert)
      Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "FObjectSerialization"
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
      Me.Text = "Implement Object Serialization and Deserialization"
      Me.frameTitle.ResumeLayout(False)
      Me.frameTitle.PerformLayout()
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub

End Class
