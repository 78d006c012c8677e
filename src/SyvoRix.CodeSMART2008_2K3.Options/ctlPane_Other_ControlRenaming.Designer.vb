Partial Class ctlPane_Other_ControlRenaming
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
	
    Friend WithEvents Image As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents chkAsk As System.Windows.Forms.CheckBox
	Friend WithEvents chkEnable As System.Windows.Forms.CheckBox
	Friend WithEvents Label1 As System.Windows.Forms.Label

    ''' <summary>The pane's plain layout: its two options and their explanations.</summary>
    Private Sub InitializeComponent()
        Me.Image = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkEnable = New System.Windows.Forms.CheckBox
        Me.chkAsk = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Size = New System.Drawing.Size(394, 30)
        Me.Label1.Text = "Quick control renaming asks for a new name of each control dropped on a form."
        Me.chkEnable.Location = New System.Drawing.Point(12, 45)
        Me.chkEnable.Name = "chkEnable"
        Me.chkEnable.Size = New System.Drawing.Size(394, 17)
        Me.chkEnable.Text = "&Enable quick control renaming"
        Me.chkAsk.Location = New System.Drawing.Point(30, 68)
        Me.chkAsk.Name = "chkAsk"
        Me.chkAsk.Size = New System.Drawing.Size(376, 17)
        Me.chkAsk.Text = "&Ask for confirmation"
        Me.Image.Location = New System.Drawing.Point(12, 100)
        Me.Image.Size = New System.Drawing.Size(17, 16)
        Me.Label2.Location = New System.Drawing.Point(32, 100)
        Me.Label2.Size = New System.Drawing.Size(374, 30)
        Me.Label2.Text = "The new name starts with the control type's prefix of the naming standards."
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.chkEnable, Me.chkAsk, Me.Image, Me.Label2})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Size = New System.Drawing.Size(422, 410)
    End Sub

End Class
