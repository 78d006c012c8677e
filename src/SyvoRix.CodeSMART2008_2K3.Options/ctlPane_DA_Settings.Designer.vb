<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_DA_Settings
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
        Me.btnCUstomize = New System.Windows.Forms.Button
        Me.lblTheCode = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnCUstomize
        '
        Me.btnCUstomize.Location = New System.Drawing.Point(15, 55)
        Me.btnCUstomize.Name = "btnCUstomize"
        Me.btnCUstomize.Size = New System.Drawing.Size(180, 24)
        Me.btnCUstomize.TabIndex = 3
        Me.btnCUstomize.Text = "C&ustomize Designer Analyzer"
        '
        'lblTheCode
        '
        Me.lblTheCode.Location = New System.Drawing.Point(12, 9)
        Me.lblTheCode.Name = "lblTheCode"
        Me.lblTheCode.Size = New System.Drawing.Size(383, 43)
        Me.lblTheCode.TabIndex = 2
        Me.lblTheCode.Text = "The Designer Analyzer can provide valuable information regarding designer standard" & _
            "s violations, designer problems and inconsistencies. Please click below in order" & _
            " to view/modify the current designer analyzer settings."
        '
        'ctlPane_DA_Settings
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnCUstomize, Me.lblTheCode})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_DA_Settings"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTheCode As System.Windows.Forms.Label
    Friend WithEvents btnCUstomize As System.Windows.Forms.Button
End Class
