Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ctlPane_Tips_Delay
	Inherits System.Windows.Forms.UserControl

	'UserControl overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents txtAutoClose As System.Windows.Forms.TextBox
    Friend WithEvents lblPixels As System.Windows.Forms.Label
    Friend WithEvents txtPixels As System.Windows.Forms.TextBox
    Friend WithEvents AutocloseIn As System.Windows.Forms.Label
    Friend WithEvents lblMouseMovement As System.Windows.Forms.Label
    Friend WithEvents lblPropertyTips As System.Windows.Forms.Label
    Friend WithEvents Seconds As System.Windows.Forms.Label
    Friend WithEvents lblMiliseconds As System.Windows.Forms.Label
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblPropertyTips = New System.Windows.Forms.Label
        Me.txtDelay = New System.Windows.Forms.TextBox
        Me.lblMiliseconds = New System.Windows.Forms.Label
        Me.AutocloseIn = New System.Windows.Forms.Label
        Me.txtAutoClose = New System.Windows.Forms.TextBox
        Me.Seconds = New System.Windows.Forms.Label
        Me.lblMouseMovement = New System.Windows.Forms.Label
        Me.txtPixels = New System.Windows.Forms.TextBox
        Me.lblPixels = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblPropertyTips
        '
        Me.lblPropertyTips.Location = New System.Drawing.Point(12, 9)
        Me.lblPropertyTips.Name = "lblPropertyTips"
        Me.lblPropertyTips.Size = New System.Drawing.Size(176, 16)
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
        'lblMiliseconds
        '
        Me.lblMiliseconds.Location = New System.Drawing.Point(192, 9)
        Me.lblMiliseconds.Name = "lblMiliseconds"
        Me.lblMiliseconds.Size = New System.Drawing.Size(72, 16)
        Me.lblMiliseconds.TabIndex = 2
        Me.lblMiliseconds.Text = "milliseconds."
        '
        'AutocloseIn
        '
        Me.AutocloseIn.AutoSize = True
        Me.AutocloseIn.Location = New System.Drawing.Point(13, 36)
        Me.AutocloseIn.Name = "AutocloseIn"
        Me.AutocloseIn.Size = New System.Drawing.Size(69, 14)
        Me.AutocloseIn.TabIndex = 3
        Me.AutocloseIn.Text = "&Autoclose in:"
        '
        'txtAutoClose
        '
        Me.txtAutoClose.Location = New System.Drawing.Point(83, 33)
        Me.txtAutoClose.Name = "txtAutoClose"
        Me.txtAutoClose.Size = New System.Drawing.Size(31, 21)
        Me.txtAutoClose.TabIndex = 4
        Me.txtAutoClose.Text = "5"
        Me.txtAutoClose.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Seconds
        '
        Me.Seconds.AutoSize = True
        Me.Seconds.Location = New System.Drawing.Point(119, 36)
        Me.Seconds.Name = "Seconds"
        Me.Seconds.Size = New System.Drawing.Size(48, 14)
        Me.Seconds.TabIndex = 5
        Me.Seconds.Text = "seconds."
        '
        'lblMouseMovement
        '
        Me.lblMouseMovement.AutoSize = True
        Me.lblMouseMovement.Location = New System.Drawing.Point(13, 64)
        Me.lblMouseMovement.Name = "lblMouseMovement"
        Me.lblMouseMovement.Size = New System.Drawing.Size(149, 14)
        Me.lblMouseMovement.TabIndex = 6
        Me.lblMouseMovement.Text = "&Mouse movement sensitivity:"
        '
        'txtPixels
        '
        Me.txtPixels.Location = New System.Drawing.Point(164, 61)
        Me.txtPixels.Name = "txtPixels"
        Me.txtPixels.Size = New System.Drawing.Size(31, 21)
        Me.txtPixels.TabIndex = 7
        Me.txtPixels.Text = "10"
        Me.txtPixels.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPixels
        '
        Me.lblPixels.AutoSize = True
        Me.lblPixels.Location = New System.Drawing.Point(194, 64)
        Me.lblPixels.Name = "lblPixels"
        Me.lblPixels.Size = New System.Drawing.Size(36, 14)
        Me.lblPixels.TabIndex = 8
        Me.lblPixels.Text = "pixels."
        '
        'ctlPane_Tips_Delay
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblPixels, Me.txtPixels, Me.lblMouseMovement, Me.Seconds, Me.txtAutoClose, Me.AutocloseIn, Me.lblMiliseconds, Me.txtDelay, Me.lblPropertyTips})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Tips_Delay"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtDelay As System.Windows.Forms.TextBox
End Class
