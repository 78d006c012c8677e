<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_ExtendedFind_Color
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
        Me.chkColorMatches = New System.Windows.Forms.CheckBox()
        Me.chkTrimMatches = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkColorMatches
        '
        Me.chkColorMatches.AutoSize = True
        Me.chkColorMatches.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkColorMatches.Location = New System.Drawing.Point(12, 9)
        Me.chkColorMatches.Name = "chkColorMatches"
        Me.chkColorMatches.Size = New System.Drawing.Size(349, 17)
        Me.chkColorMatches.TabIndex = 0
        Me.chkColorMatches.Text = "&Color the 'Code' result list field for matches in strings and comments"
        Me.chkColorMatches.UseVisualStyleBackColor = True
        '
        'chkTrimMatches
        '
        Me.chkTrimMatches.AutoSize = True
        Me.chkTrimMatches.Location = New System.Drawing.Point(12, 35)
        Me.chkTrimMatches.Name = "chkTrimMatches"
        Me.chkTrimMatches.Size = New System.Drawing.Size(273, 17)
        Me.chkTrimMatches.TabIndex = 1
        Me.chkTrimMatches.Text = "&Left trim whitespaces from the 'Code' result list field"
        Me.chkTrimMatches.UseVisualStyleBackColor = True
        '
        'ctlPane_ExtendedFind_Color
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkTrimMatches)
        Me.Controls.Add(Me.chkColorMatches)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_ExtendedFind_Color"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkColorMatches As System.Windows.Forms.CheckBox
    Friend WithEvents chkTrimMatches As System.Windows.Forms.CheckBox

End Class
