<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_Interface_DialogPos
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

    Friend WithEvents pnlPanel1 As System.Windows.Forms.Panel
    Friend WithEvents lblRecMultiMon As System.Windows.Forms.Label
    Friend WithEvents radAlwaysCenter As System.Windows.Forms.RadioButton
    Friend WithEvents lblSimpleMOn As System.Windows.Forms.Label
    Friend WithEvents radAlwaysSave As System.Windows.Forms.RadioButton
    Friend WithEvents pnlPanel2 As System.Windows.Forms.Panel
    Friend WithEvents lblConsider As System.Windows.Forms.Label
    Friend WithEvents radMouse As System.Windows.Forms.RadioButton
    Friend WithEvents radNETide As System.Windows.Forms.RadioButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlPanel1 = New System.Windows.Forms.Panel
        Me.pnlPanel2 = New System.Windows.Forms.Panel
        Me.radNETide = New System.Windows.Forms.RadioButton
        Me.radMouse = New System.Windows.Forms.RadioButton
        Me.lblConsider = New System.Windows.Forms.Label
        Me.lblRecMultiMon = New System.Windows.Forms.Label
        Me.radAlwaysCenter = New System.Windows.Forms.RadioButton
        Me.lblSimpleMOn = New System.Windows.Forms.Label
        Me.radAlwaysSave = New System.Windows.Forms.RadioButton
        Me.pnlPanel1.SuspendLayout()
        Me.pnlPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPanel1
        '
        Me.pnlPanel1.Controls.Add(Me.pnlPanel2)
        Me.pnlPanel1.Controls.Add(Me.lblRecMultiMon)
        Me.pnlPanel1.Controls.Add(Me.radAlwaysCenter)
        Me.pnlPanel1.Controls.Add(Me.lblSimpleMOn)
        Me.pnlPanel1.Controls.Add(Me.radAlwaysSave)
        Me.pnlPanel1.Location = New System.Drawing.Point(0, 0)
        Me.pnlPanel1.Name = "pnlPanel1"
        Me.pnlPanel1.Size = New System.Drawing.Size(422, 406)
        Me.pnlPanel1.TabIndex = 1
        '
        'pnlPanel2
        '
        Me.pnlPanel2.Controls.Add(Me.radNETide)
        Me.pnlPanel2.Controls.Add(Me.radMouse)
        Me.pnlPanel2.Controls.Add(Me.lblConsider)
        Me.pnlPanel2.Location = New System.Drawing.Point(0, 77)
        Me.pnlPanel2.Name = "pnlPanel2"
        Me.pnlPanel2.Size = New System.Drawing.Size(422, 316)
        Me.pnlPanel2.TabIndex = 5
        '
        'radNETide
        '
        Me.radNETide.AutoSize = True
        Me.radNETide.Location = New System.Drawing.Point(33, 44)
        Me.radNETide.Name = "radNETide"
        Me.radNETide.Size = New System.Drawing.Size(286, 17)
        Me.radNETide.TabIndex = 8
        Me.radNETide.TabStop = True
        Me.radNETide.Text = "The monitor containing the active &Visual Studio session"
        '
        'radMouse
        '
        Me.radMouse.AutoSize = True
        Me.radMouse.Location = New System.Drawing.Point(33, 24)
        Me.radMouse.Name = "radMouse"
        Me.radMouse.Size = New System.Drawing.Size(220, 17)
        Me.radMouse.TabIndex = 7
        Me.radMouse.TabStop = True
        Me.radMouse.Text = "The monitor containing the &mouse cursor"
        '
        'lblConsider
        '
        Me.lblConsider.AutoSize = True
        Me.lblConsider.Location = New System.Drawing.Point(32, 8)
        Me.lblConsider.Name = "lblConsider"
        Me.lblConsider.Size = New System.Drawing.Size(146, 13)
        Me.lblConsider.TabIndex = 6
        Me.lblConsider.Text = "Consider the current display:"
        '
        'lblRecMultiMon
        '
        Me.lblRecMultiMon.AutoSize = True
        Me.lblRecMultiMon.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecMultiMon.Location = New System.Drawing.Point(31, 64)
        Me.lblRecMultiMon.Name = "lblRecMultiMon"
        Me.lblRecMultiMon.Size = New System.Drawing.Size(287, 13)
        Me.lblRecMultiMon.TabIndex = 4
        Me.lblRecMultiMon.Text = "(Recommended for multiple monitor display configurations)"
        '
        'radAlwaysCenter
        '
        Me.radAlwaysCenter.AutoSize = True
        Me.radAlwaysCenter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radAlwaysCenter.Location = New System.Drawing.Point(12, 46)
        Me.radAlwaysCenter.Name = "radAlwaysCenter"
        Me.radAlwaysCenter.Size = New System.Drawing.Size(237, 17)
        Me.radAlwaysCenter.TabIndex = 3
        Me.radAlwaysCenter.TabStop = True
        Me.radAlwaysCenter.Text = "Al&ways center dialogs on the current display"
        '
        'lblSimpleMOn
        '
        Me.lblSimpleMOn.AutoSize = True
        Me.lblSimpleMOn.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSimpleMOn.Location = New System.Drawing.Point(31, 27)
        Me.lblSimpleMOn.Name = "lblSimpleMOn"
        Me.lblSimpleMOn.Size = New System.Drawing.Size(278, 13)
        Me.lblSimpleMOn.TabIndex = 2
        Me.lblSimpleMOn.Text = "(Recommended for single monitor display configurations)"
        '
        'radAlwaysSave
        '
        Me.radAlwaysSave.AutoSize = True
        Me.radAlwaysSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radAlwaysSave.Location = New System.Drawing.Point(12, 9)
        Me.radAlwaysSave.Name = "radAlwaysSave"
        Me.radAlwaysSave.Size = New System.Drawing.Size(200, 17)
        Me.radAlwaysSave.TabIndex = 0
        Me.radAlwaysSave.TabStop = True
        Me.radAlwaysSave.Text = "&Always save/restore dialog positions"
        '
        'ctlPane_Interface_DialogPos
        '
        Me.Controls.Add(Me.pnlPanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Interface_DialogPos"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.pnlPanel1.ResumeLayout(False)
        Me.pnlPanel1.PerformLayout()
        Me.pnlPanel2.ResumeLayout(False)
        Me.pnlPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
