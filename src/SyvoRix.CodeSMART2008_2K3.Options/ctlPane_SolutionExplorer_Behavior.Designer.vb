Partial Class ctlPane_SolutionExplorer_Behavior
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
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
        Me.chkIncludeComments = New System.Windows.Forms.CheckBox()
        Me.chkDoubleClick = New System.Windows.Forms.CheckBox()
        Me.lblLabel1 = New System.Windows.Forms.Label()
        Me.chkAutosyncCurrent = New System.Windows.Forms.CheckBox()
        Me.chkEmphasizePublic = New System.Windows.Forms.CheckBox()
        Me.radUseDistinct = New System.Windows.Forms.RadioButton()
        Me.radBoldPublic = New System.Windows.Forms.RadioButton()
        Me.chkAssumeMethod = New System.Windows.Forms.CheckBox()
        Me.lblEventImplementor = New System.Windows.Forms.Label()
        Me.chkRefreshOnSave = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkIncludeComments
        '
        Me.chkIncludeComments.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkIncludeComments.Location = New System.Drawing.Point(12, 167)
        Me.chkIncludeComments.Name = "chkIncludeComments"
        Me.chkIncludeComments.Size = New System.Drawing.Size(380, 16)
        Me.chkIncludeComments.TabIndex = 7
        Me.chkIncludeComments.Text = "Include comments &with member body (when Cut, Copy, Remove"
        '
        'chkDoubleClick
        '
        Me.chkDoubleClick.Location = New System.Drawing.Point(12, 206)
        Me.chkDoubleClick.Name = "chkDoubleClick"
        Me.chkDoubleClick.Size = New System.Drawing.Size(390, 15)
        Me.chkDoubleClick.TabIndex = 9
        Me.chkDoubleClick.Text = "&Double-click on designer nodes always opens the code window"
        '
        'lblLabel1
        '
        Me.lblLabel1.AutoSize = True
        Me.lblLabel1.Location = New System.Drawing.Point(28, 185)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(206, 14)
        Me.lblLabel1.TabIndex = 8
        Me.lblLabel1.Text = "and Select in Code commands are used)"
        '
        'chkAutosyncCurrent
        '
        Me.chkAutosyncCurrent.BackColor = System.Drawing.SystemColors.Control
        Me.chkAutosyncCurrent.Location = New System.Drawing.Point(12, 72)
        Me.chkAutosyncCurrent.Name = "chkAutosyncCurrent"
        Me.chkAutosyncCurrent.Size = New System.Drawing.Size(248, 16)
        Me.chkAutosyncCurrent.TabIndex = 3
        Me.chkAutosyncCurrent.Text = "&Autosync current project item"
        '
        'chkEmphasizePublic
        '
        Me.chkEmphasizePublic.BackColor = System.Drawing.SystemColors.Control
        Me.chkEmphasizePublic.Location = New System.Drawing.Point(12, 99)
        Me.chkEmphasizePublic.Name = "chkEmphasizePublic"
        Me.chkEmphasizePublic.Size = New System.Drawing.Size(308, 16)
        Me.chkEmphasizePublic.TabIndex = 4
        Me.chkEmphasizePublic.Text = "&Emphasize public and internal/friend code elements"
        '
        'radUseDistinct
        '
        Me.radUseDistinct.BackColor = System.Drawing.SystemColors.Control
        Me.radUseDistinct.Location = New System.Drawing.Point(30, 117)
        Me.radUseDistinct.Name = "radUseDistinct"
        Me.radUseDistinct.Size = New System.Drawing.Size(298, 16)
        Me.radUseDistinct.TabIndex = 5
        Me.radUseDistinct.Text = "&Use distinct glyph icons for each node type"
        '
        'radBoldPublic
        '
        Me.radBoldPublic.BackColor = System.Drawing.SystemColors.Control
        Me.radBoldPublic.Location = New System.Drawing.Point(30, 137)
        Me.radBoldPublic.Name = "radBoldPublic"
        Me.radBoldPublic.Size = New System.Drawing.Size(346, 16)
        Me.radBoldPublic.TabIndex = 6
        Me.radBoldPublic.Text = "&Bold public nodes only (as in CodeSMART previous versions)"
        '
        'chkAssumeMethod
        '
        Me.chkAssumeMethod.Location = New System.Drawing.Point(12, 9)
        Me.chkAssumeMethod.Name = "chkAssumeMethod"
        Me.chkAssumeMethod.Size = New System.Drawing.Size(400, 16)
        Me.chkAssumeMethod.TabIndex = 0
        Me.chkAssumeMethod.Text = "&Assume method is an event implementor if the definition matches the"
        '
        'lblEventImplementor
        '
        Me.lblEventImplementor.Location = New System.Drawing.Point(28, 24)
        Me.lblEventImplementor.Name = "lblEventImplementor"
        Me.lblEventImplementor.Size = New System.Drawing.Size(192, 16)
        Me.lblEventImplementor.TabIndex = 1
        Me.lblEventImplementor.Text = "standard event implementor pattern"
        '
        'chkRefreshOnSave
        '
        Me.chkRefreshOnSave.Location = New System.Drawing.Point(12, 45)
        Me.chkRefreshOnSave.Name = "chkRefreshOnSave"
        Me.chkRefreshOnSave.Size = New System.Drawing.Size(224, 16)
        Me.chkRefreshOnSave.TabIndex = 2
        Me.chkRefreshOnSave.Text = "&Save event triggers project item refresh"
        '
        'ctlPane_SolutionExplorer_Behavior
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkRefreshOnSave, Me.lblEventImplementor, Me.chkAssumeMethod, Me.radBoldPublic, Me.radUseDistinct, Me.chkEmphasizePublic, Me.chkAutosyncCurrent, Me.lblLabel1, Me.chkDoubleClick, Me.chkIncludeComments})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_SolutionExplorer_Behavior"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub
#Region "Variables that were in Designer Generated Region"
    Friend WithEvents chkRefreshOnSave As System.Windows.Forms.CheckBox
    Friend WithEvents lblEventImplementor As System.Windows.Forms.Label
    Friend WithEvents chkAssumeMethod As System.Windows.Forms.CheckBox
    Friend WithEvents radBoldPublic As System.Windows.Forms.RadioButton
    Friend WithEvents radUseDistinct As System.Windows.Forms.RadioButton
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents chkIncludeComments As System.Windows.Forms.CheckBox
    Friend WithEvents chkEmphasizePublic As System.Windows.Forms.CheckBox
    Friend WithEvents chkDoubleClick As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutosyncCurrent As System.Windows.Forms.CheckBox
#End Region
End Class
