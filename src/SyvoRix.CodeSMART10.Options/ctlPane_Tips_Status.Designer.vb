<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_Tips_Status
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
        Me.chkOpEnablePropTips = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkOpEnablePropTips
        '
        Me.chkOpEnablePropTips.AutoSize = True
        Me.chkOpEnablePropTips.Location = New System.Drawing.Point(12, 8)
        Me.chkOpEnablePropTips.Name = "chkOpEnablePropTips"
        Me.chkOpEnablePropTips.Size = New System.Drawing.Size(125, 17)
        Me.chkOpEnablePropTips.TabIndex = 1
        Me.chkOpEnablePropTips.Text = "&Enable Property Tips"
        '
        'ctlPane_Tips_Status
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkOpEnablePropTips)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Tips_Status"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkOpEnablePropTips As System.Windows.Forms.CheckBox
End Class
