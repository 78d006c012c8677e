<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_General_Offline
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

    Friend WithEvents chkAskFor As System.Windows.Forms.CheckBox
    Friend WithEvents txtAutoSave As System.Windows.Forms.TextBox
    Friend WithEvents cmdUpdate As System.Windows.Forms.Button
    Friend WithEvents PicImage As System.Windows.Forms.PictureBox
    Friend WithEvents lblOfflineFolder As System.Windows.Forms.Label
    Friend WithEvents pnlPanel1 As System.Windows.Forms.Panel
    Friend WithEvents chkAutomaticallyUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents lblOfflinePath As System.Windows.Forms.Label
    Friend WithEvents llbOffLinePath As System.Windows.Forms.LinkLabel
    Friend WithEvents lblDBStatus As System.Windows.Forms.Label
    Friend WithEvents lblLabel2 As Label
    Friend WithEvents lblLabel1 As Label
End Class
