Partial Class ctlPane_DesignerTools_NewControl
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

    Friend WithEvents chkEnable As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkEnable = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkEnable
        '
        Me.chkEnable.AutoSize = True
        Me.chkEnable.Location = New System.Drawing.Point(12, 9)
        Me.chkEnable.Name = "chkEnable"
        Me.chkEnable.Size = New System.Drawing.Size(199, 17)
        Me.chkEnable.TabIndex = 11
        Me.chkEnable.Text = "&Enable the New Control Spy feature"
        Me.Controls.Add(Me.chkEnable)
        '
        'ctlPane_DesignerTools_NewControl
        '
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_DesignerTools_NewControl"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
