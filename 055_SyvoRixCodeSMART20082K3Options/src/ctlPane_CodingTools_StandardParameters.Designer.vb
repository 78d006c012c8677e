Partial Class ctlPane_CodingTools_StandardParameters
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

   Friend WithEvents Label4 As System.Windows.Forms.Label
   Friend WithEvents Image As System.Windows.Forms.PictureBox
   Friend WithEvents Label2 As System.Windows.Forms.Label
   Friend WithEvents Label1 As System.Windows.Forms.Label
   Friend WithEvents lblDescription As System.Windows.Forms.Label
   Friend WithEvents btnDefault As System.Windows.Forms.Button
   Friend WithEvents cmbStdParameters As System.Windows.Forms.ComboBox
   Friend WithEvents txtFormat As System.Windows.Forms.TextBox
End Class
