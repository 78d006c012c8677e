Partial Class ctlPane_Other_Autosave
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

	'NOTE: the following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.chkAutoSave = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtAutoSave = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'chkAutoSave
        '
        Me.chkAutoSave.Checked = True
        Me.chkAutoSave.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkAutoSave.Location = New System.Drawing.Point(12, 9)
        Me.chkAutoSave.Name = "chkAutoSave"
        Me.chkAutoSave.Size = New System.Drawing.Size(244, 17)
        Me.chkAutoSave.TabIndex = 0
        Me.chkAutoSave.Text = "&Enable the CodeSMART AutoSave"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(28, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(220, 14)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "&AutoSave interval (from 1 to 120 minutes):"
        '
        'txtAutoSave
        '
        Me.txtAutoSave.Location = New System.Drawing.Point(241, 35)
        Me.txtAutoSave.MaxLength = 3
        Me.txtAutoSave.Name = "txtAutoSave"
        Me.txtAutoSave.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtAutoSave.Size = New System.Drawing.Size(34, 21)
        Me.txtAutoSave.TabIndex = 2
        Me.txtAutoSave.Text = "5"
        '
        'ctlPane_Other_Autosave
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtAutoSave, Me.Label1, Me.chkAutoSave})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Other_Autosave"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

	End Sub
    Friend WithEvents chkAutoSave As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAutoSave As System.Windows.Forms.TextBox

End Class
