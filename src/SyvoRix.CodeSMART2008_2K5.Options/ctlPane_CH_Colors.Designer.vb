<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_CH_Colors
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblPleaseUse = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblPleaseUse
        '
        Me.lblPleaseUse.Location = New System.Drawing.Point(13, 14)
        Me.lblPleaseUse.Name = "lblPleaseUse"
        Me.lblPleaseUse.Size = New System.Drawing.Size(385, 33)
        Me.lblPleaseUse.TabIndex = 26
        Me.lblPleaseUse.Text = "Code Highlighting colors are available in the Visual Studio 'Options' dialog - lo" & _
            "ok for 'CS: *' items in the 'Environment / Fonts and Colors' pane."
        '
        'ctlPane_CH_Colors
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblPleaseUse)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CH_Colors"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblPleaseUse As System.Windows.Forms.Label

End Class
