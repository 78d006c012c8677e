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
End Class
