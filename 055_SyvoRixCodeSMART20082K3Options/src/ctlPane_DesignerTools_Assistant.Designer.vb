Partial Class ctlPane_DesignerTools_Assistant
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkEnableFineMover As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableFastMover As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableSizer As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableCoord As System.Windows.Forms.CheckBox
    Friend WithEvents picDH_ON As System.Windows.Forms.PictureBox
    Friend WithEvents picDH_OFF As System.Windows.Forms.PictureBox

#End Region

End Class
