Imports SyvoRix.CodeSMART2008_2K5.Globals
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
        Me.chkEmphasizeControls.AutoSize = True
        Me.chkEmphasizeControls.Location = New System.Drawing.Point(12, 9)
        Me.chkEmphasizeControls.Name = "chkEmphasizeControls"
        Me.chkEmphasizeControls.Size = New System.Drawing.Size(303, 17)
        Me.chkEmphasizeControls.TabIndex = 0
        Me.chkEmphasizeControls.Text = "&Emphasize controls with the TabStop property set to True"
        Me.chkEmphasizeControls.UseVisualStyleBackColor = True
        '
        'chkShowTree
        '
        Me.chkShowTree.AutoSize = True
        Me.chkShowTree.Location = New System.Drawing.Point(12, 37)
        Me.chkShowTree.Name = "chkShowTree"
        Me.chkShowTree.Size = New System.Drawing.Size(192, 17)
        Me.chkShowTree.TabIndex = 1
        Me.chkShowTree.Text = "&Show tree nodes like 'Text [Name]'"
        Me.chkShowTree.UseVisualStyleBackColor = True
        '
        'chkShowType
        '
        Me.chkShowType.AutoSize = True
        Me.chkShowType.Location = New System.Drawing.Point(12, 65)
        Me.chkShowType.Name = "chkShowType"
        Me.chkShowType.Size = New System.Drawing.Size(240, 17)
        Me.chkShowType.TabIndex = 2
        Me.chkShowType.Text = "Include control &type information in node text"
        Me.chkShowType.UseVisualStyleBackColor = True
        '
        'chkDoNot
        '
        Me.chkDoNot.AutoSize = True
        Me.chkDoNot.Location = New System.Drawing.Point(30, 89)
        Me.chkDoNot.Name = "chkDoNot"
        Me.chkDoNot.Size = New System.Drawing.Size(279, 17)
        Me.chkDoNot.TabIndex = 3
        Me.chkDoNot.Text = "E&xcept if control belongs to 'System.Windows.Forms'"
        Me.chkDoNot.UseVisualStyleBackColor = True
        '
        'ctlPane_DesignerExplorer_Settings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkDoNot)
        Me.Controls.Add(Me.chkShowType)
        Me.Controls.Add(Me.chkShowTree)
        Me.Controls.Add(Me.chkEmphasizeControls)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_DesignerExplorer_Settings"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkEmphasizeControls As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowTree As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowType As System.Windows.Forms.CheckBox
    Friend WithEvents chkDoNot As System.Windows.Forms.CheckBox

End Class
