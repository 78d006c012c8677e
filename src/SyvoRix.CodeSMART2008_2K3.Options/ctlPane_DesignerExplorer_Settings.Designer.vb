<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_DesignerExplorer_Settings
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
        Me.chkEmphasizeControls = New System.Windows.Forms.CheckBox
        Me.chkShowTree = New System.Windows.Forms.CheckBox
        Me.chkShowType = New System.Windows.Forms.CheckBox
        Me.chkDoNot = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkEmphasizeControls
        '
        Me.chkEmphasizeControls.Location = New System.Drawing.Point(12, 9)
        Me.chkEmphasizeControls.Name = "chkEmphasizeControls"
        Me.chkEmphasizeControls.Size = New System.Drawing.Size(348, 18)
        Me.chkEmphasizeControls.TabIndex = 0
        Me.chkEmphasizeControls.Text = "&Emphasize controls with the TabStop property set to True"
        '
        'chkShowTree
        '
        Me.chkShowTree.Location = New System.Drawing.Point(12, 33)
        Me.chkShowTree.Name = "chkShowTree"
        Me.chkShowTree.Size = New System.Drawing.Size(336, 18)
        Me.chkShowTree.TabIndex = 1
        Me.chkShowTree.Text = "&Show tree nodes like 'Text [Name]'"
        '
        'chkShowType
        '
        Me.chkShowType.Location = New System.Drawing.Point(12, 58)
        Me.chkShowType.Name = "chkShowType"
        Me.chkShowType.Size = New System.Drawing.Size(300, 18)
        Me.chkShowType.TabIndex = 2
        Me.chkShowType.Text = "Include control &type information in node text"
        '
        'chkDoNot
        '
        Me.chkDoNot.Location = New System.Drawing.Point(31, 81)
        Me.chkDoNot.Name = "chkDoNot"
        Me.chkDoNot.Size = New System.Drawing.Size(240, 16)
        Me.chkDoNot.TabIndex = 3
        Me.chkDoNot.Text = "E&xcept if control belongs to 'System.Windows.Forms'"
        '
        'ctlPane_DesignerExplorer_Settings
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkDoNot, Me.chkShowType, Me.chkShowTree, Me.chkEmphasizeControls})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Name = "ctlPane_DesignerExplorer_Settings"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkDoNot As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowTree As System.Windows.Forms.CheckBox
    Friend WithEvents chkEmphasizeControls As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowType As System.Windows.Forms.CheckBox
End Class
