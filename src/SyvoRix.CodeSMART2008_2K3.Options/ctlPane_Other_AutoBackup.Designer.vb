Partial Class ctlPane_Other_AutoBackup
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

    Friend WithEvents chkBackup As System.Windows.Forms.CheckBox

    'NOTE: the following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkBackup = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkBackup
        '
        Me.chkBackup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkBackup.Location = New System.Drawing.Point(12, 9)
        Me.chkBackup.Name = "chkBackup"
        Me.chkBackup.Size = New System.Drawing.Size(304, 17)
        Me.chkBackup.TabIndex = 0
        Me.chkBackup.Text = "&Force the IDE create backup copies when saving files"
        '
        'ctlPane_Other_AutoBackup
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkBackup})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Other_AutoBackup"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub

End Class
