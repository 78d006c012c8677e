<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_Naming_Standards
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
        Me.btnStandards = New System.Windows.Forms.Button
        Me.lblUseThe = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnStandards
        '
        Me.btnStandards.Location = New System.Drawing.Point(15, 59)
        Me.btnStandards.Name = "btnStandards"
        Me.btnStandards.Size = New System.Drawing.Size(142, 24)
        Me.btnStandards.TabIndex = 7
        Me.btnStandards.Text = "&Naming Standards"
        Me.btnStandards.UseVisualStyleBackColor = True
        '
        'lblUseThe
        '
        Me.lblUseThe.BackColor = System.Drawing.SystemColors.Control
        Me.lblUseThe.Location = New System.Drawing.Point(12, 9)
        Me.lblUseThe.Name = "lblUseThe"
        Me.lblUseThe.Size = New System.Drawing.Size(381, 43)
        Me.lblUseThe.TabIndex = 6
        Me.lblUseThe.Text = "Use the Naming Standards Manager to specify the coding standards used by you/your" & _
            " team. These settings are used by CodeSMART in code generation operations."
        '
        'ctlPane_Naming_Standards
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnStandards)
        Me.Controls.Add(Me.lblUseThe)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Naming_Standards"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnStandards As System.Windows.Forms.Button
    Friend WithEvents lblUseThe As System.Windows.Forms.Label

End Class
