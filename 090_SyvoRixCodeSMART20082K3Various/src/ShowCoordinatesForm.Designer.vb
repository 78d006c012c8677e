Partial Class ShowCoordinatesForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents lblStatic As System.Windows.Forms.Label
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents frameTitle As System.Windows.Forms.GroupBox
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkEnableFineMover As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkEnableFastMover As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableSizer As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableCoord As System.Windows.Forms.CheckBox
    Friend WithEvents picDH_OFF As System.Windows.Forms.PictureBox
    Friend WithEvents picDH_ON As System.Windows.Forms.PictureBox
End Class
