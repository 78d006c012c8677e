Partial Class ctlPane_Interface_Messages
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
        Me.chkOpSplashMsg = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkOpSplashMsg
        '
        Me.chkOpSplashMsg.AutoSize = True
        Me.chkOpSplashMsg.Location = New System.Drawing.Point(12, 8)
        Me.chkOpSplashMsg.Name = "chkOpSplashMsg"
        Me.chkOpSplashMsg.Size = New System.Drawing.Size(300, 17)
        Me.chkOpSplashMsg.TabIndex = 0
        Me.chkOpSplashMsg.Text = "&Automatically show the CodeSMART output window pane"
        '
        'ctlPane_Interface_Messages
        '
        Me.Controls.Add(Me.chkOpSplashMsg)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Interface_Messages"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkOpSplashMsg As System.Windows.Forms.CheckBox

End Class
