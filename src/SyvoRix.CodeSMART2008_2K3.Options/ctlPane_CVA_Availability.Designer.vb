Partial Class ctlPane_CVA_Availability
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
        Me.chkEnable = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkEnable
        '
        Me.chkEnable.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnable.Location = New System.Drawing.Point(12, 9)
        Me.chkEnable.Name = "chkEnable"
        Me.chkEnable.Size = New System.Drawing.Size(290, 16)
        Me.chkEnable.TabIndex = 0
        Me.chkEnable.Text = "&Enable the Code View Assistant"
        '
        'ctlPane_CVA_Availability
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkEnable})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CVA_Availability"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkEnable As System.Windows.Forms.CheckBox

End Class
