<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_Tips_Delay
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
        Me.lblPropertyTips = New System.Windows.Forms.Label()
        Me.txtDelay = New System.Windows.Forms.TextBox()
        Me.lblLabel1 = New System.Windows.Forms.Label()
        Me.lblAutocloseIn = New System.Windows.Forms.Label()
        Me.txtAutoClose = New System.Windows.Forms.TextBox()
        Me.lblSeconds = New System.Windows.Forms.Label()
        Me.lblMouseMovement = New System.Windows.Forms.Label()
        Me.txtPixels = New System.Windows.Forms.TextBox()
        Me.lblPixels = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblPropertyTips
        '
        Me.lblPropertyTips.AutoSize = True
        Me.lblPropertyTips.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.lblPropertyTips.Location = New System.Drawing.Point(12, 9)
        Me.lblPropertyTips.Name = "lblPropertyTips"
        Me.lblPropertyTips.Size = New System.Drawing.Size(143, 13)
        Me.lblPropertyTips.TabIndex = 0
        Me.lblPropertyTips.Text = "Property Tips window &delay:"
        '
        'txtDelay
        '
        Me.txtDelay.Location = New System.Drawing.Point(158, 6)
        Me.txtDelay.MaxLength = 4
        Me.txtDelay.Name = "txtDelay"
        Me.txtDelay.Size = New System.Drawing.Size(31, 21)
        Me.txtDelay.TabIndex = 1
        Me.txtDelay.Text = "250"
        Me.txtDelay.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblLabel1
        '
        Me.lblLabel1.AutoSize = True
        Me.lblLabel1.Location = New System.Drawing.Point(195, 9)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(64, 13)
        Me.lblLabel1.TabIndex = 2
        Me.lblLabel1.Text = "miliseconds."
        '
        'lblAutocloseIn
        '
        Me.lblAutocloseIn.AutoSize = True
        Me.lblAutocloseIn.Location = New System.Drawing.Point(12, 34)
        Me.lblAutocloseIn.Name = "lblAutocloseIn"
        Me.lblAutocloseIn.Size = New System.Drawing.Size(69, 13)
        Me.lblAutocloseIn.TabIndex = 3
        Me.lblAutocloseIn.Text = "&Autoclose in:"
        '
        'txtAutoClose
        '
        Me.txtAutoClose.Location = New System.Drawing.Point(87, 31)
        Me.txtAutoClose.Name = "txtAutoClose"
        Me.txtAutoClose.Size = New System.Drawing.Size(33, 21)
        Me.txtAutoClose.TabIndex = 4
        Me.txtAutoClose.Text = "5"
        Me.txtAutoClose.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSeconds
        '
        Me.lblSeconds.AutoSize = True
        Me.lblSeconds.Location = New System.Drawing.Point(126, 34)
        Me.lblSeconds.Name = "lblSeconds"
        Me.lblSeconds.Size = New System.Drawing.Size(50, 13)
        Me.lblSeconds.TabIndex = 5
        Me.lblSeconds.Text = "seconds."
        '
        'lblMouseMovement
        '
        Me.lblMouseMovement.AutoSize = True
        Me.lblMouseMovement.Location = New System.Drawing.Point(12, 60)
        Me.lblMouseMovement.Name = "lblMouseMovement"
        Me.lblMouseMovement.Size = New System.Drawing.Size(146, 13)
        Me.lblMouseMovement.TabIndex = 6
        Me.lblMouseMovement.Text = "&Mouse movement sensitivity:"
        '
        'txtPixels
        '
        Me.txtPixels.Location = New System.Drawing.Point(164, 57)
        Me.txtPixels.Name = "txtPixels"
        Me.txtPixels.Size = New System.Drawing.Size(35, 21)
        Me.txtPixels.TabIndex = 7
        Me.txtPixels.Text = "10"
        Me.txtPixels.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPixels
        '
        Me.lblPixels.AutoSize = True
        Me.lblPixels.Location = New System.Drawing.Point(205, 60)
        Me.lblPixels.Name = "lblPixels"
        Me.lblPixels.Size = New System.Drawing.Size(38, 13)
        Me.lblPixels.TabIndex = 8
        Me.lblPixels.Text = "pixels."
        '
        'ctlPane_Tips_Delay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblPixels)
        Me.Controls.Add(Me.txtPixels)
        Me.Controls.Add(Me.lblMouseMovement)
        Me.Controls.Add(Me.lblSeconds)
        Me.Controls.Add(Me.txtAutoClose)
        Me.Controls.Add(Me.lblAutocloseIn)
        Me.Controls.Add(Me.lblLabel1)
        Me.Controls.Add(Me.txtDelay)
        Me.Controls.Add(Me.lblPropertyTips)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Tips_Delay"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPropertyTips As System.Windows.Forms.Label
    Friend WithEvents txtDelay As System.Windows.Forms.TextBox
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents lblAutocloseIn As System.Windows.Forms.Label
    Friend WithEvents txtAutoClose As System.Windows.Forms.TextBox
    Friend WithEvents lblSeconds As System.Windows.Forms.Label
    Friend WithEvents lblMouseMovement As System.Windows.Forms.Label
    Friend WithEvents txtPixels As System.Windows.Forms.TextBox
    Friend WithEvents lblPixels As System.Windows.Forms.Label

End Class
