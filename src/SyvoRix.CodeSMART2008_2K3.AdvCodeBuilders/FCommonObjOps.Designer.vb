Partial Friend Class FCommonObjOps
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnStandards As System.Windows.Forms.Button
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents frameTitle As System.Windows.Forms.GroupBox
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents lblStatic As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents chkGenerateComments As System.Windows.Forms.CheckBox
    Friend WithEvents ckbOverrideEquals As System.Windows.Forms.CheckBox
    Friend WithEvents ckbClone As System.Windows.Forms.CheckBox
    Friend WithEvents chkEncloseTheInsertedTextInARegion As System.Windows.Forms.CheckBox
    Friend WithEvents rdbDeep As System.Windows.Forms.RadioButton
    Friend WithEvents rdbShallow As System.Windows.Forms.RadioButton
    Friend WithEvents chkAddDeep As System.Windows.Forms.CheckBox
    Friend WithEvents ckbOverloadOps As System.Windows.Forms.CheckBox
    Friend WithEvents ckbBaseFirst As System.Windows.Forms.CheckBox
    Friend WithEvents rdbRefType As System.Windows.Forms.RadioButton
    Friend WithEvents cmdInsert As System.Windows.Forms.Button
    Friend WithEvents rdbValueType As System.Windows.Forms.RadioButton

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Me.components IsNot Nothing Then
            Me.components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdInsert = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.ckbOverrideEquals = New System.Windows.Forms.CheckBox
        Me.ckbClone = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.chkAddDeep = New System.Windows.Forms.CheckBox
        Me.rdbDeep = New System.Windows.Forms.RadioButton
        Me.rdbShallow = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.chkEncloseTheInsertedTextInARegion = New System.Windows.Forms.CheckBox
        Me.lblLabel1 = New System.Windows.Forms.Label
        Me.lblLabel2 = New System.Windows.Forms.Label
        Me.chkGenerateComments = New System.Windows.Forms.CheckBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.ckbOverloadOps = New System.Windows.Forms.CheckBox
        Me.ckbBaseFirst = New System.Windows.Forms.CheckBox
        Me.rdbRefType = New System.Windows.Forms.RadioButton
        Me.rdbValueType = New System.Windows.Forms.RadioButton
        Me.frameTitle = New System.Windows.Forms.GroupBox
        Me.lblHint = New System.Windows.Forms.Label
        Me.lblStatic = New System.Windows.Forms.Label
        Me.lblExplanation = New System.Windows.Forms.Label
        Me.btnStandards = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.frameTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdInsert
        '
        Me.cmdInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInsert.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdInsert.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsert.Location = New System.Drawing.Point(295, 391)
        Me.cmdInsert.Name = "cmdInsert"
        Me.cmdInsert.Size = New System.Drawing.Size(66, 24)
        Me.cmdInsert.TabIndex = 19
        Me.cmdInsert.Text = "&Insert >>"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(366, 391)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(66, 24)
        Me.cmdCancel.TabIndex = 20
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(6, 391)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(66, 24)
        Me.cmdHelp.TabIndex = 17
        Me.cmdHelp.Text = "&Help"
        '
        'ckbOverrideEquals
        '
        Me.ckbOverrideEquals.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ckbOverrideEquals.Checked = True
        Me.ckbOverrideEquals.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckbOverrideEquals.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ckbOverrideEquals.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbOverrideEquals.Location = New System.Drawing.Point(10, 94)
        Me.ckbOverrideEquals.Name = "ckbOverrideEquals"
        Me.ckbOverrideEquals.Size = New System.Drawing.Size(368, 19)
        Me.ckbOverrideEquals.TabIndex = 4
        Me.ckbOverrideEquals.Text = "O&verride the default 'Equals' and 'GetHashCode' methods"
        '
        'ckbClone
        '
        Me.ckbClone.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ckbClone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ckbClone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbClone.Location = New System.Drawing.Point(10, 210)
        Me.ckbClone.Name = "ckbClone"
        Me.ckbClone.Size = New System.Drawing.Size(388, 19)
        Me.ckbClone.TabIndex = 9
        Me.ckbClone.Text = "Im&plement the 'ICloneable' interface and add the 'Clone' method"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkAddDeep, Me.rdbDeep, Me.rdbShallow})
        Me.Panel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(28, 232)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(390, 64)
        Me.Panel1.TabIndex = 12
        '
        'chkAddDeep
        '
        Me.chkAddDeep.Enabled = False
        Me.chkAddDeep.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAddDeep.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAddDeep.Location = New System.Drawing.Point(26, 42)
        Me.chkAddDeep.Name = "chkAddDeep"
        Me.chkAddDeep.Size = New System.Drawing.Size(332, 20)
        Me.chkAddDeep.TabIndex = 12
        Me.chkAddDeep.Text = "&Generate code for deep cloning"
        '
        'rdbDeep
        '
        Me.rdbDeep.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbDeep.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbDeep.Location = New System.Drawing.Point(4, 22)
        Me.rdbDeep.Name = "rdbDeep"
        Me.rdbDeep.Size = New System.Drawing.Size(282, 19)
        Me.rdbDeep.TabIndex = 11
        Me.rdbDeep.TabStop = True
        Me.rdbDeep.Text = "&Make a deep copy"
        '
        'rdbShallow
        '
        Me.rdbShallow.Checked = True
        Me.rdbShallow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbShallow.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbShallow.Location = New System.Drawing.Point(4, 2)
        Me.rdbShallow.Name = "rdbShallow"
        Me.rdbShallow.Size = New System.Drawing.Size(275, 19)
        Me.rdbShallow.TabIndex = 10
        Me.rdbShallow.TabStop = True
        Me.rdbShallow.Text = "M&ake a shallow copy"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 313)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 14)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Code insertion options:"
        '
        'chkEncloseTheInsertedTextInARegion
        '
        Me.chkEncloseTheInsertedTextInARegion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkEncloseTheInsertedTextInARegion.Checked = True
        Me.chkEncloseTheInsertedTextInARegion.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEncloseTheInsertedTextInARegion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEncloseTheInsertedTextInARegion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEncloseTheInsertedTextInARegion.Location = New System.Drawing.Point(10, 356)
        Me.chkEncloseTheInsertedTextInARegion.Name = "chkEncloseTheInsertedTextInARegion"
        Me.chkEncloseTheInsertedTextInARegion.Size = New System.Drawing.Size(356, 18)
        Me.chkEncloseTheInsertedTextInARegion.TabIndex = 15
        Me.chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
        '
        'lblLabel1
        '
        Me.lblLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblLabel1.AutoSize = True
        Me.lblLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel1.Location = New System.Drawing.Point(8, 74)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(148, 14)
        Me.lblLabel1.TabIndex = 3
        Me.lblLabel1.Text = "Code generation options:"
        '
        'lblLabel2
        '
        Me.lblLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLabel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLabel2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel2.Location = New System.Drawing.Point(-4, 382)
        Me.lblLabel2.Name = "lblLabel2"
        Me.lblLabel2.Size = New System.Drawing.Size(447, 2)
        Me.lblLabel2.TabIndex = 16
        '
        'chkGenerateComments
        '
        Me.chkGenerateComments.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkGenerateComments.Checked = True
        Me.chkGenerateComments.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGenerateComments.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkGenerateComments.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGenerateComments.Location = New System.Drawing.Point(10, 331)
        Me.chkGenerateComments.Name = "chkGenerateComments"
        Me.chkGenerateComments.Size = New System.Drawing.Size(353, 24)
        Me.chkGenerateComments.TabIndex = 14
        Me.chkGenerateComments.Text = "Generate &XML comments"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.ckbOverloadOps, Me.ckbBaseFirst, Me.rdbRefType, Me.rdbValueType})
        Me.Panel2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.Location = New System.Drawing.Point(28, 111)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(390, 94)
        Me.Panel2.TabIndex = 6
        '
        'ckbOverloadOps
        '
        Me.ckbOverloadOps.Enabled = False
        Me.ckbOverloadOps.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ckbOverloadOps.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbOverloadOps.Location = New System.Drawing.Point(26, 69)
        Me.ckbOverloadOps.Name = "ckbOverloadOps"
        Me.ckbOverloadOps.Size = New System.Drawing.Size(344, 19)
        Me.ckbOverloadOps.TabIndex = 8
        Me.ckbOverloadOps.Text = "&Overload the '==' and '!=' operators (C# only)"
        '
        'ckbBaseFirst
        '
        Me.ckbBaseFirst.Enabled = False
        Me.ckbBaseFirst.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ckbBaseFirst.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbBaseFirst.Location = New System.Drawing.Point(26, 49)
        Me.ckbBaseFirst.Name = "ckbBaseFirst"
        Me.ckbBaseFirst.Size = New System.Drawing.Size(344, 19)
        Me.ckbBaseFirst.TabIndex = 7
        Me.ckbBaseFirst.Text = "Ca&ll the base type's 'Equals' implementation first"
        '
        'rdbRefType
        '
        Me.rdbRefType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbRefType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbRefType.Location = New System.Drawing.Point(4, 27)
        Me.rdbRefType.Name = "rdbRefType"
        Me.rdbRefType.Size = New System.Drawing.Size(313, 19)
        Me.rdbRefType.TabIndex = 6
        Me.rdbRefType.TabStop = True
        Me.rdbRefType.Text = "&The current type is a reference type"
        '
        'rdbValueType
        '
        Me.rdbValueType.Checked = True
        Me.rdbValueType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbValueType.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbValueType.Location = New System.Drawing.Point(4, 7)
        Me.rdbValueType.Name = "rdbValueType"
        Me.rdbValueType.Size = New System.Drawing.Size(315, 19)
        Me.rdbValueType.TabIndex = 5
        Me.rdbValueType.TabStop = True
        Me.rdbValueType.Text = "The c&urrent type is a value type"
        '
        'frameTitle
        '
        Me.frameTitle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frameTitle.BackColor = System.Drawing.SystemColors.Window
        Me.frameTitle.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblHint, Me.lblStatic, Me.lblExplanation})
        Me.frameTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameTitle.Location = New System.Drawing.Point(-2, -8)
        Me.frameTitle.Name = "frameTitle"
        Me.frameTitle.Size = New System.Drawing.Size(458, 75)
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
        Me.lblHint.Size = New System.Drawing.Size(396, 28)
        Me.lblHint.TabIndex = 2
        Me.lblHint.Text = "Check this option to make sure that the implementation of the 'Equals' method star" & _
            "ts with a call to the base type's Equals (other than Object.Equals)."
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
        Me.lblExplanation.Size = New System.Drawing.Size(426, 29)
        Me.lblExplanation.TabIndex = 0
        Me.lblExplanation.Text = "This wizard will generate the code that is necessary to implement object cloning " & _
            "and comparison operations."
        '
        'btnStandards
        '
        Me.btnStandards.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStandards.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStandards.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStandards.Location = New System.Drawing.Point(77, 391)
        Me.btnStandards.Name = "btnStandards"
        Me.btnStandards.Size = New System.Drawing.Size(66, 24)
        Me.btnStandards.TabIndex = 18
        Me.btnStandards.Text = "&Standards"
        '
        'FCommonObjOps
        '
        Me.AcceptButton = Me.cmdInsert
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(438, 421)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnStandards, Me.frameTitle, Me.Panel2, Me.chkGenerateComments, Me.lblLabel2, Me.lblLabel1, Me.Label4, Me.chkEncloseTheInsertedTextInARegion, Me.Panel1, Me.ckbClone, Me.ckbOverrideEquals, Me.cmdHelp, Me.cmdCancel, Me.cmdInsert})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FCommonObjOps"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Implement Common Object Operations "
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.frameTitle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
