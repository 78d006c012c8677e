Partial Class NewControlSpyForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnSyncText As System.Windows.Forms.Button
    Friend WithEvents btnSyncName As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtWords As System.Windows.Forms.TextBox
    Friend WithEvents chkConvertCarriageReturnsIntoUnderscores As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseOnlyTextFirstWords As System.Windows.Forms.CheckBox
    Friend WithEvents lblWords As System.Windows.Forms.Label
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label
    Friend WithEvents lblLabel3 As System.Windows.Forms.Label
    Friend WithEvents btnStandards As System.Windows.Forms.Button
    Friend WithEvents rdbAutoFillName As System.Windows.Forms.RadioButton
    Friend WithEvents rdbAutoFillText As System.Windows.Forms.RadioButton
    Friend WithEvents rdbNoAutoFill As System.Windows.Forms.RadioButton
    Friend WithEvents picNoFill As System.Windows.Forms.PictureBox
    Friend WithEvents picAutoFillName As System.Windows.Forms.PictureBox
    Friend WithEvents picAutoFillText As System.Windows.Forms.PictureBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtText As System.Windows.Forms.TextBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NewControlSpyForm))
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblText = New System.Windows.Forms.Label()
        Me.txtText = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnSyncText = New System.Windows.Forms.Button()
        Me.btnSyncName = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkUseOnlyTextFirstWords = New System.Windows.Forms.CheckBox()
        Me.txtWords = New System.Windows.Forms.TextBox()
        Me.chkConvertCarriageReturnsIntoUnderscores = New System.Windows.Forms.CheckBox()
        Me.lblWords = New System.Windows.Forms.Label()
        Me.btnStandards = New System.Windows.Forms.Button()
        Me.lblLabel1 = New System.Windows.Forms.Label()
        Me.rdbAutoFillName = New System.Windows.Forms.RadioButton()
        Me.rdbAutoFillText = New System.Windows.Forms.RadioButton()
        Me.rdbNoAutoFill = New System.Windows.Forms.RadioButton()
        Me.lblLabel2 = New System.Windows.Forms.Label()
        Me.lblLabel3 = New System.Windows.Forms.Label()
        Me.picNoFill = New System.Windows.Forms.PictureBox()
        Me.picAutoFillName = New System.Windows.Forms.PictureBox()
        Me.picAutoFillText = New System.Windows.Forms.PictureBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblHint = New System.Windows.Forms.Label()
        CType(Me.picNoFill, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAutoFillName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAutoFillText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.Location = New System.Drawing.Point(7, 10)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(42, 13)
        Me.lblName.TabIndex = 7
        Me.lblName.Text = "&Name:"
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtName.Location = New System.Drawing.Point(92, 7)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(303, 21)
        Me.txtName.TabIndex = 8
        '
        'lblText
        '
        Me.lblText.AutoSize = True
        Me.lblText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblText.Location = New System.Drawing.Point(7, 44)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(36, 13)
        Me.lblText.TabIndex = 9
        Me.lblText.Text = "&Text:"
        '
        'txtText
        '
        Me.txtText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtText.Location = New System.Drawing.Point(91, 40)
        Me.txtText.Multiline = True
        Me.txtText.Name = "txtText"
        Me.txtText.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtText.Size = New System.Drawing.Size(303, 124)
        Me.txtText.TabIndex = 10
        '
        'btnOK
        '
        Me.btnOK.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(401, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(66, 23)
        Me.btnOK.TabIndex = 21
        Me.btnOK.Text = "&OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(401, 62)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(66, 23)
        Me.btnCancel.TabIndex = 24
        Me.btnCancel.Text = "&Cancel"
        '
        'btnApply
        '
        Me.btnApply.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApply.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnApply.Location = New System.Drawing.Point(401, 34)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(66, 23)
        Me.btnApply.TabIndex = 22
        Me.btnApply.Text = "&Apply"
        '
        'btnSyncText
        '
        Me.btnSyncText.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.btnSyncText.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSyncText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSyncText.Location = New System.Drawing.Point(187, 243)
        Me.btnSyncText.Name = "btnSyncText"
        Me.btnSyncText.Size = New System.Drawing.Size(89, 23)
        Me.btnSyncText.TabIndex = 17
        Me.btnSyncText.Text = "Text << Name"
        Me.ToolTip1.SetToolTip(Me.btnSyncText, "Fill Text from Name")
        '
        'btnSyncName
        '
        Me.btnSyncName.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.btnSyncName.Enabled = False
        Me.btnSyncName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSyncName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSyncName.Location = New System.Drawing.Point(90, 243)
        Me.btnSyncName.Name = "btnSyncName"
        Me.btnSyncName.Size = New System.Drawing.Size(89, 23)
        Me.btnSyncName.TabIndex = 16
        Me.btnSyncName.Text = "Name << Text"
        Me.ToolTip1.SetToolTip(Me.btnSyncName, "Fill Name from Text")
        '
        'chkUseOnlyTextFirstWords
        '
        Me.chkUseOnlyTextFirstWords.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.chkUseOnlyTextFirstWords.Checked = True
        Me.chkUseOnlyTextFirstWords.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseOnlyTextFirstWords.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseOnlyTextFirstWords.Location = New System.Drawing.Point(90, 300)
        Me.chkUseOnlyTextFirstWords.Name = "chkUseOnlyTextFirstWords"
        Me.chkUseOnlyTextFirstWords.Size = New System.Drawing.Size(108, 15)
        Me.chkUseOnlyTextFirstWords.TabIndex = 18
        Me.chkUseOnlyTextFirstWords.Text = "Use only the &first"
        '
        'txtWords
        '
        Me.txtWords.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.txtWords.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWords.Location = New System.Drawing.Point(196, 298)
        Me.txtWords.Name = "txtWords"
        Me.txtWords.Size = New System.Drawing.Size(24, 21)
        Me.txtWords.TabIndex = 19
        Me.txtWords.Text = "2"
        Me.txtWords.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkConvertCarriageReturnsIntoUnderscores
        '
        Me.chkConvertCarriageReturnsIntoUnderscores.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.chkConvertCarriageReturnsIntoUnderscores.Checked = True
        Me.chkConvertCarriageReturnsIntoUnderscores.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkConvertCarriageReturnsIntoUnderscores.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkConvertCarriageReturnsIntoUnderscores.Location = New System.Drawing.Point(90, 322)
        Me.chkConvertCarriageReturnsIntoUnderscores.Name = "chkConvertCarriageReturnsIntoUnderscores"
        Me.chkConvertCarriageReturnsIntoUnderscores.Size = New System.Drawing.Size(234, 17)
        Me.chkConvertCarriageReturnsIntoUnderscores.TabIndex = 20
        Me.chkConvertCarriageReturnsIntoUnderscores.Text = "Convert carriage returns into &underscores"
        '
        'lblWords
        '
        Me.lblWords.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.lblWords.AutoSize = True
        Me.lblWords.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWords.Location = New System.Drawing.Point(223, 301)
        Me.lblWords.Name = "lblWords"
        Me.lblWords.Size = New System.Drawing.Size(82, 13)
        Me.lblWords.TabIndex = 26
        Me.lblWords.Text = "text field words"
        '
        'btnStandards
        '
        Me.btnStandards.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnStandards.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStandards.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStandards.Location = New System.Drawing.Point(401, 114)
        Me.btnStandards.Name = "btnStandards"
        Me.btnStandards.Size = New System.Drawing.Size(66, 23)
        Me.btnStandards.TabIndex = 25
        Me.btnStandards.Text = "&Standards"
        '
        'lblLabel1
        '
        Me.lblLabel1.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.lblLabel1.AutoSize = True
        Me.lblLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel1.Location = New System.Drawing.Point(7, 176)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(57, 13)
        Me.lblLabel1.TabIndex = 11
        Me.lblLabel1.Text = "Auto-F&ill:"
        '
        'rdbAutoFillName
        '
        Me.rdbAutoFillName.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.rdbAutoFillName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbAutoFillName.Location = New System.Drawing.Point(89, 174)
        Me.rdbAutoFillName.Name = "rdbAutoFillName"
        Me.rdbAutoFillName.Size = New System.Drawing.Size(265, 18)
        Me.rdbAutoFillName.TabIndex = 12
        Me.rdbAutoFillName.Text = "Name <-  Text (name from text)"
        '
        'rdbAutoFillText
        '
        Me.rdbAutoFillText.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.rdbAutoFillText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbAutoFillText.Location = New System.Drawing.Point(89, 194)
        Me.rdbAutoFillText.Name = "rdbAutoFillText"
        Me.rdbAutoFillText.Size = New System.Drawing.Size(265, 19)
        Me.rdbAutoFillText.TabIndex = 13
        Me.rdbAutoFillText.Text = "Text <-  Name (text from name)"
        '
        'rdbNoAutoFill
        '
        Me.rdbNoAutoFill.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.rdbNoAutoFill.Checked = True
        Me.rdbNoAutoFill.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbNoAutoFill.Location = New System.Drawing.Point(89, 215)
        Me.rdbNoAutoFill.Name = "rdbNoAutoFill"
        Me.rdbNoAutoFill.Size = New System.Drawing.Size(108, 18)
        Me.rdbNoAutoFill.TabIndex = 14
        Me.rdbNoAutoFill.TabStop = True
        Me.rdbNoAutoFill.Text = "None"
        '
        'lblLabel2
        '
        Me.lblLabel2.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.lblLabel2.AutoSize = True
        Me.lblLabel2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel2.Location = New System.Drawing.Point(7, 247)
        Me.lblLabel2.Name = "lblLabel2"
        Me.lblLabel2.Size = New System.Drawing.Size(77, 13)
        Me.lblLabel2.TabIndex = 15
        Me.lblLabel2.Text = "&Manually fill:"
        '
        'lblLabel3
        '
        Me.lblLabel3.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.lblLabel3.AutoSize = True
        Me.lblLabel3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel3.Location = New System.Drawing.Point(7, 279)
        Me.lblLabel3.Name = "lblLabel3"
        Me.lblLabel3.Size = New System.Drawing.Size(168, 13)
        Me.lblLabel3.TabIndex = 23
        Me.lblLabel3.Text = "'Name from Text' fill options:"
        '
        'picNoFill
        '
        Me.picNoFill.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.picNoFill.BackColor = System.Drawing.SystemColors.Control
        Me.picNoFill.Image = CType(resources.GetObject("picNoFill.Image"), System.Drawing.Image)
        Me.picNoFill.Location = New System.Drawing.Point(239, 23)
        Me.picNoFill.Name = "picNoFill"
        Me.picNoFill.Size = New System.Drawing.Size(15, 12)
        Me.picNoFill.TabIndex = 24
        Me.picNoFill.TabStop = False
        '
        'picAutoFillName
        '
        Me.picAutoFillName.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.picAutoFillName.BackColor = System.Drawing.SystemColors.Control
        Me.picAutoFillName.Image = CType(resources.GetObject("picAutoFillName.Image"), System.Drawing.Image)
        Me.picAutoFillName.Location = New System.Drawing.Point(239, 23)
        Me.picAutoFillName.Name = "picAutoFillName"
        Me.picAutoFillName.Size = New System.Drawing.Size(15, 12)
        Me.picAutoFillName.TabIndex = 25
        Me.picAutoFillName.TabStop = False
        '
        'picAutoFillText
        '
        Me.picAutoFillText.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.picAutoFillText.BackColor = System.Drawing.SystemColors.Control
        Me.picAutoFillText.Image = CType(resources.GetObject("picAutoFillText.Image"), System.Drawing.Image)
        Me.picAutoFillText.Location = New System.Drawing.Point(239, 23)
        Me.picAutoFillText.Name = "picAutoFillText"
        Me.picAutoFillText.Size = New System.Drawing.Size(15, 12)
        Me.picAutoFillText.TabIndex = 26
        Me.picAutoFillText.TabStop = False
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelp.Location = New System.Drawing.Point(401, 142)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(66, 23)
        Me.btnHelp.TabIndex = 27
        Me.btnHelp.Text = "&Help"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lblHint)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 342)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(464, 42)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        '
        'lblHint
        '
        Me.lblHint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHint.Location = New System.Drawing.Point(3, 11)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(455, 28)
        Me.lblHint.TabIndex = 7
        Me.lblHint.Text = "Change the name of the control (the previous name is displayed in the dialog's ca" & _
            "ption)."
        '
        'NewControlSpyForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(472, 388)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnStandards)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblLabel3)
        Me.Controls.Add(Me.lblLabel2)
        Me.Controls.Add(Me.lblLabel1)
        Me.Controls.Add(Me.lblWords)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.rdbNoAutoFill)
        Me.Controls.Add(Me.rdbAutoFillText)
        Me.Controls.Add(Me.rdbAutoFillName)
        Me.Controls.Add(Me.chkConvertCarriageReturnsIntoUnderscores)
        Me.Controls.Add(Me.txtWords)
        Me.Controls.Add(Me.chkUseOnlyTextFirstWords)
        Me.Controls.Add(Me.btnSyncName)
        Me.Controls.Add(Me.btnSyncText)
        Me.Controls.Add(Me.txtText)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.picAutoFillName)
        Me.Controls.Add(Me.picAutoFillText)
        Me.Controls.Add(Me.picNoFill)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(450, 371)
        Me.Name = "NewControlSpyForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "New Control Spy"
        CType(Me.picNoFill, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAutoFillName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAutoFillText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
