Partial Friend Class ctlPane_CA_Settings
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblTheCode As System.Windows.Forms.Label
    Friend WithEvents btnCUstomize As System.Windows.Forms.Button

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub


    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTheCode = New System.Windows.Forms.Label
        Me.btnCUstomize = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblTheCode
        '
        Me.lblTheCode.Location = New System.Drawing.Point(12, 9)
        Me.lblTheCode.Name = "lblTheCode"
        Me.lblTheCode.Size = New System.Drawing.Size(383, 43)
        Me.lblTheCode.TabIndex = 0
        Me.lblTheCode.Text = "The Code Analyzer can provide valuable information regarding dead code, code perf" & _
            "ormance and potential problems. Please click below in order to view/modify the c" & _
            "urrent code analyzer settings."
        '
        'btnCUstomize
        '
        Me.btnCUstomize.Location = New System.Drawing.Point(15, 55)
        Me.btnCUstomize.Name = "btnCUstomize"
        Me.btnCUstomize.Size = New System.Drawing.Size(180, 24)
        Me.btnCUstomize.TabIndex = 1
        Me.btnCUstomize.Text = "C&ustomize Code Analyzer"
        '
        'ctlPane_CA_Settings
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnCUstomize, Me.lblTheCode})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CA_Settings"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub

End Class
