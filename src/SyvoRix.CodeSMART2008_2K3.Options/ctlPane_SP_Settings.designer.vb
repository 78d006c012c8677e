<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_SP_Settings
#Region "Windows Form Designer generated code"
    Inherits System.Windows.Forms.UserControl
    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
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
    Friend WithEvents chkDblClick As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkDblClick = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkDblClick
        '
        Me.chkDblClick.Checked = True
        Me.chkDblClick.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDblClick.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDblClick.Location = New System.Drawing.Point(12, 9)
        Me.chkDblClick.Name = "chkDblClick"
        Me.chkDblClick.Size = New System.Drawing.Size(272, 17)
        Me.chkDblClick.TabIndex = 0
        Me.chkDblClick.Text = "O&pen the suggestions dialog box on double-click"
        '
        'ctlPane_SP_Settings
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkDblClick})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_SP_Settings"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
