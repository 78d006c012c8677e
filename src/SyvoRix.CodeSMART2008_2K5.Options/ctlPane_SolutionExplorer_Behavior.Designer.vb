<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_SolutionExplorer_Behavior
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkIncludeComments = New System.Windows.Forms.CheckBox
        Me.chkDoubleClick = New System.Windows.Forms.CheckBox
        Me.chkRefreshOnSave = New System.Windows.Forms.CheckBox
        Me.chkAutosyncCurrent = New System.Windows.Forms.CheckBox
        Me.chkEmphasizePublic = New System.Windows.Forms.CheckBox
        Me.radUseDistinct = New System.Windows.Forms.RadioButton
        Me.radBoldPublic = New System.Windows.Forms.RadioButton
        Me.chkENable = New System.Windows.Forms.CheckBox
        Me.lblMaximumNumber = New System.Windows.Forms.Label
        Me.txtMaxPerType = New System.Windows.Forms.TextBox
        Me.lblNumberOf = New System.Windows.Forms.Label
        Me.txtNrDays = New System.Windows.Forms.TextBox
        Me.chkAssumeMethod = New System.Windows.Forms.CheckBox
        Me.lblNodesIn = New System.Windows.Forms.Label
        Me.lblDays1 = New System.Windows.Forms.Label
        Me.chkShowMessage = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        Me.chkIncludeComments.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkIncludeComments.Location = New System.Drawing.Point(12, 239)
        Me.chkIncludeComments.Name = "chkIncludeComments"
        Me.chkIncludeComments.Size = New System.Drawing.Size(396, 31)
        Me.chkIncludeComments.TabIndex = 12
        Me.chkIncludeComments.Text = "Include comments &with member body (when Cut, Copy, Remove and Select in Code commands are used)"
        Me.chkIncludeComments.UseVisualStyleBackColor = True
        Me.chkDoubleClick.AutoSize = True
        Me.chkDoubleClick.Location = New System.Drawing.Point(12, 279)
        Me.chkDoubleClick.Name = "chkDoubleClick"
        Me.chkDoubleClick.Size = New System.Drawing.Size(325, 17)
        Me.chkDoubleClick.TabIndex = 14
        Me.chkDoubleClick.Text = "&Double-click on designer nodes always opens the code window"
        Me.chkDoubleClick.UseVisualStyleBackColor = True
        Me.chkRefreshOnSave.AutoSize = True
        Me.chkRefreshOnSave.BackColor = System.Drawing.SystemColors.Control
        Me.chkRefreshOnSave.Location = New System.Drawing.Point(12, 45)
        Me.chkRefreshOnSave.Name = "chkRefreshOnSave"
        Me.chkRefreshOnSave.Size = New System.Drawing.Size(219, 17)
        Me.chkRefreshOnSave.TabIndex = 1
        Me.chkRefreshOnSave.Text = "&Save event triggers project item refresh"
        Me.chkRefreshOnSave.UseVisualStyleBackColor = False
        Me.chkAutosyncCurrent.AutoSize = True
        Me.chkAutosyncCurrent.BackColor = System.Drawing.SystemColors.Control
        Me.chkAutosyncCurrent.Location = New System.Drawing.Point(12, 72)
        Me.chkAutosyncCurrent.Name = "chkAutosyncCurrent"
        Me.chkAutosyncCurrent.Size = New System.Drawing.Size(169, 17)
        Me.chkAutosyncCurrent.TabIndex = 2
        Me.chkAutosyncCurrent.Text = "&Autosync current project item"
        Me.chkAutosyncCurrent.UseVisualStyleBackColor = False
        Me.chkEmphasizePublic.AutoSize = True
        Me.chkEmphasizePublic.BackColor = System.Drawing.SystemColors.Control
        Me.chkEmphasizePublic.Location = New System.Drawing.Point(12, 98)
        Me.chkEmphasizePublic.Name = "chkEmphasizePublic"
        Me.chkEmphasizePublic.Size = New System.Drawing.Size(270, 17)
        Me.chkEmphasizePublic.TabIndex = 3
        Me.chkEmphasizePublic.Text = "&Emphasize public and internal/friend code elements"
        Me.chkEmphasizePublic.UseVisualStyleBackColor = False
        Me.radUseDistinct.AutoSize = True
        Me.radUseDistinct.BackColor = System.Drawing.SystemColors.Control
        Me.radUseDistinct.Location = New System.Drawing.Point(32, 118)
        Me.radUseDistinct.Name = "radUseDistinct"
        Me.radUseDistinct.Size = New System.Drawing.Size(231, 17)
        Me.radUseDistinct.TabIndex = 4
        Me.radUseDistinct.TabStop = True
        Me.radUseDistinct.Text = "&Use distinct glyph icons for each node type"
        Me.radUseDistinct.UseVisualStyleBackColor = False
        Me.radBoldPublic.AutoSize = True
        Me.radBoldPublic.BackColor = System.Drawing.SystemColors.Control
        Me.radBoldPublic.Location = New System.Drawing.Point(32, 140)
        Me.radBoldPublic.Name = "radBoldPublic"
        Me.radBoldPublic.Size = New System.Drawing.Size(312, 17)
        Me.radBoldPublic.TabIndex = 5
        Me.radBoldPublic.TabStop = True
        Me.radBoldPublic.Text = "&Bold public nodes only (as in CodeSMART previous versions)"
        Me.radBoldPublic.UseVisualStyleBackColor = False
        Me.chkENable.AutoSize = True
        Me.chkENable.BackColor = System.Drawing.SystemColors.Control
        Me.chkENable.Location = New System.Drawing.Point(12, 167)
        Me.chkENable.Name = "chkENable"
        Me.chkENable.Size = New System.Drawing.Size(183, 17)
        Me.chkENable.TabIndex = 6
        Me.chkENable.Text = "E&nable member node highlighting"
        Me.chkENable.UseVisualStyleBackColor = False
        Me.lblMaximumNumber.AutoSize = True
        Me.lblMaximumNumber.BackColor = System.Drawing.SystemColors.Control
        Me.lblMaximumNumber.Location = New System.Drawing.Point(34, 190)
        Me.lblMaximumNumber.Name = "lblMaximumNumber"
        Me.lblMaximumNumber.Size = New System.Drawing.Size(87, 13)
        Me.lblMaximumNumber.TabIndex = 7
        Me.lblMaximumNumber.Text = "&Highlight at most"
        Me.txtMaxPerType.BackColor = System.Drawing.SystemColors.Window
        Me.txtMaxPerType.Location = New System.Drawing.Point(124, 187)
        Me.txtMaxPerType.MaxLength = 2
        Me.txtMaxPerType.Name = "txtMaxPerType"
        Me.txtMaxPerType.Size = New System.Drawing.Size(33, 21)
        Me.txtMaxPerType.TabIndex = 8
        Me.txtMaxPerType.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lblNumberOf.AutoSize = True
        Me.lblNumberOf.BackColor = System.Drawing.SystemColors.Control
        Me.lblNumberOf.Location = New System.Drawing.Point(34, 213)
        Me.lblNumberOf.Name = "lblNumberOf"
        Me.lblNumberOf.Size = New System.Drawing.Size(148, 13)
        Me.lblNumberOf.TabIndex = 10
        Me.lblNumberOf.Text = "Highlighted items e&xpire after"
        Me.txtNrDays.BackColor = System.Drawing.SystemColors.Window
        Me.txtNrDays.Location = New System.Drawing.Point(183, 210)
        Me.txtNrDays.MaxLength = 2
        Me.txtNrDays.Name = "txtNrDays"
        Me.txtNrDays.Size = New System.Drawing.Size(30, 21)
        Me.txtNrDays.TabIndex = 11
        Me.txtNrDays.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.chkAssumeMethod.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkAssumeMethod.Location = New System.Drawing.Point(12, 9)
        Me.chkAssumeMethod.Name = "chkAssumeMethod"
        Me.chkAssumeMethod.Size = New System.Drawing.Size(381, 30)
        Me.chkAssumeMethod.TabIndex = 0
        Me.chkAssumeMethod.Text = "Assu&me method is an event implementor if the definition matches the standard event implementor pattern"
        Me.chkAssumeMethod.UseVisualStyleBackColor = True
        Me.lblNodesIn.AutoSize = True
        Me.lblNodesIn.Location = New System.Drawing.Point(163, 190)
        Me.lblNodesIn.Name = "lblNodesIn"
        Me.lblNodesIn.Size = New System.Drawing.Size(200, 13)
        Me.lblNodesIn.TabIndex = 9
        Me.lblNodesIn.Text = "nodes in each type node branch (3 - 15)"
        Me.lblDays1.AutoSize = True
        Me.lblDays1.Location = New System.Drawing.Point(214, 213)
        Me.lblDays1.Name = "lblDays1"
        Me.lblDays1.Size = New System.Drawing.Size(63, 13)
        Me.lblDays1.TabIndex = 13
        Me.lblDays1.Text = "days (1 - 7)"
        Me.chkShowMessage.AutoSize = True
        Me.chkShowMessage.Location = New System.Drawing.Point(12, 305)
        Me.chkShowMessage.Name = "chkShowMessage"
        Me.chkShowMessage.Size = New System.Drawing.Size(363, 17)
        Me.chkShowMessage.TabIndex = 15
        Me.chkShowMessage.Text = "Show warning messages when expanding ASP&X code behind file nodes"
        Me.chkShowMessage.UseVisualStyleBackColor = True
        Me.Controls.Add(Me.chkShowMessage)
        Me.Controls.Add(Me.lblDays1)
        Me.Controls.Add(Me.lblNodesIn)
        Me.Controls.Add(Me.chkAssumeMethod)
        Me.Controls.Add(Me.txtNrDays)
        Me.Controls.Add(Me.lblNumberOf)
        Me.Controls.Add(Me.txtMaxPerType)
        Me.Controls.Add(Me.lblMaximumNumber)
        Me.Controls.Add(Me.chkENable)
        Me.Controls.Add(Me.radBoldPublic)
        Me.Controls.Add(Me.radUseDistinct)
        Me.Controls.Add(Me.chkEmphasizePublic)
        Me.Controls.Add(Me.chkAutosyncCurrent)
        Me.Controls.Add(Me.chkRefreshOnSave)
        Me.Controls.Add(Me.chkDoubleClick)
        Me.Controls.Add(Me.chkIncludeComments)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(0, 5)
        Me.Name = "ctlPane_SolutionExplorer_Behavior"
        Me.Size = New System.Drawing.Size(428, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents chkIncludeComments As Windows.Forms.CheckBox
    Friend WithEvents chkDoubleClick As Windows.Forms.CheckBox
    Friend WithEvents chkRefreshOnSave As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutosyncCurrent As Windows.Forms.CheckBox
    Friend WithEvents chkEmphasizePublic As Windows.Forms.CheckBox
    Friend WithEvents radUseDistinct As Windows.Forms.RadioButton
    Friend WithEvents radBoldPublic As Windows.Forms.RadioButton
    Friend WithEvents chkENable As Windows.Forms.CheckBox
    Friend WithEvents lblMaximumNumber As Windows.Forms.Label
    Friend WithEvents txtMaxPerType As Windows.Forms.TextBox
    Friend WithEvents lblNumberOf As Windows.Forms.Label
    Friend WithEvents txtNrDays As Windows.Forms.TextBox
    Friend WithEvents chkAssumeMethod As Windows.Forms.CheckBox
    Friend WithEvents lblNodesIn As System.Windows.Forms.Label
    Friend WithEvents lblDays1 As System.Windows.Forms.Label
    Friend WithEvents chkShowMessage As System.Windows.Forms.CheckBox
End Class
