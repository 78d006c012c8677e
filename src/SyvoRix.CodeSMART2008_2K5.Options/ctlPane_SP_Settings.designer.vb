<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_SP_Settings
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
        Me.chkDblClick = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkDblClick
        '
        Me.chkDblClick.AutoSize = True
        Me.chkDblClick.Checked = True
        Me.chkDblClick.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDblClick.Location = New System.Drawing.Point(12, 9)
        Me.chkDblClick.Name = "chkDblClick"
        Me.chkDblClick.Size = New System.Drawing.Size(256, 17)
        Me.chkDblClick.TabIndex = 0
        Me.chkDblClick.Text = "O&pen the suggestions dialog box on double-click"
        '
        'ctlPane_SP_Settings
        '
        Me.Controls.Add(Me.chkDblClick)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_SP_Settings"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkDblClick As System.Windows.Forms.CheckBox

End Class
