<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_General_Update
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
        Me.btnCheckNow = New System.Windows.Forms.Button
        Me.pnlPanel1 = New System.Windows.Forms.Panel
        Me.pnlPanel2 = New System.Windows.Forms.Panel
        Me.pnlPanel3 = New System.Windows.Forms.Panel
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.lblUserName = New System.Windows.Forms.Label
        Me.chkProxyRequires = New System.Windows.Forms.CheckBox
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.lblPort = New System.Windows.Forms.Label
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.lblAddress = New System.Windows.Forms.Label
        Me.radManualConfiguration = New System.Windows.Forms.RadioButton
        Me.radDetectSettings = New System.Windows.Forms.RadioButton
        Me.lblProxySettings = New System.Windows.Forms.Label
        Me.lblWhenTo = New System.Windows.Forms.Label
        Me.radAutomaticallyCheck = New System.Windows.Forms.RadioButton
        Me.radManuallyCheck = New System.Windows.Forms.RadioButton
        Me.pnlPanel1.SuspendLayout()
        Me.pnlPanel2.SuspendLayout()
        Me.pnlPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCheckNow
        '
        Me.btnCheckNow.Location = New System.Drawing.Point(28, 83)
        Me.btnCheckNow.Name = "btnCheckNow"
        Me.btnCheckNow.Size = New System.Drawing.Size(76, 23)
        Me.btnCheckNow.TabIndex = 3
        Me.btnCheckNow.Text = "&Check Now"
        Me.btnCheckNow.UseVisualStyleBackColor = True
        '
        'pnlPanel1
        '
        Me.pnlPanel1.Controls.Add(Me.pnlPanel2)
        Me.pnlPanel1.Controls.Add(Me.radManualConfiguration)
        Me.pnlPanel1.Controls.Add(Me.radDetectSettings)
        Me.pnlPanel1.Location = New System.Drawing.Point(15, 143)
        Me.pnlPanel1.Name = "pnlPanel1"
        Me.pnlPanel1.Size = New System.Drawing.Size(404, 263)
        Me.pnlPanel1.TabIndex = 5
        '
        'pnlPanel2
        '
        Me.pnlPanel2.Controls.Add(Me.pnlPanel3)
        Me.pnlPanel2.Controls.Add(Me.chkProxyRequires)
        Me.pnlPanel2.Controls.Add(Me.txtPort)
        Me.pnlPanel2.Controls.Add(Me.lblPort)
        Me.pnlPanel2.Controls.Add(Me.txtAddress)
        Me.pnlPanel2.Controls.Add(Me.lblAddress)
        Me.pnlPanel2.Location = New System.Drawing.Point(3, 55)
        Me.pnlPanel2.Name = "pnlPanel2"
        Me.pnlPanel2.Size = New System.Drawing.Size(398, 223)
        Me.pnlPanel2.TabIndex = 8
        '
        'pnlPanel3
        '
        Me.pnlPanel3.Controls.Add(Me.txtPassword)
        Me.pnlPanel3.Controls.Add(Me.lblPassword)
        Me.pnlPanel3.Controls.Add(Me.txtUserName)
        Me.pnlPanel3.Controls.Add(Me.lblUserName)
        Me.pnlPanel3.Location = New System.Drawing.Point(3, 59)
        Me.pnlPanel3.Name = "pnlPanel3"
        Me.pnlPanel3.Size = New System.Drawing.Size(392, 161)
        Me.pnlPanel3.TabIndex = 14
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(137, 32)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(226, 21)
        Me.txtPassword.TabIndex = 18
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(69, 35)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(57, 13)
        Me.lblPassword.TabIndex = 17
        Me.lblPassword.Text = "&Password:"
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(137, 1)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(226, 21)
        Me.txtUserName.TabIndex = 16
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Location = New System.Drawing.Point(69, 4)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(62, 13)
        Me.lblUserName.TabIndex = 15
        Me.lblUserName.Text = "&User name:"
        '
        'chkProxyRequires
        '
        Me.chkProxyRequires.AutoSize = True
        Me.chkProxyRequires.Location = New System.Drawing.Point(35, 38)
        Me.chkProxyRequires.Name = "chkProxyRequires"
        Me.chkProxyRequires.Size = New System.Drawing.Size(168, 17)
        Me.chkProxyRequires.TabIndex = 13
        Me.chkProxyRequires.Text = "P&roxy requires authentication"
        Me.chkProxyRequires.UseVisualStyleBackColor = True
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(325, 11)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(41, 21)
        Me.txtPort.TabIndex = 12
        Me.txtPort.Text = "80"
        Me.txtPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(290, 14)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(31, 13)
        Me.lblPort.TabIndex = 11
        Me.lblPort.Text = "P&ort:"
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(86, 11)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(191, 21)
        Me.txtAddress.TabIndex = 10
        '
        'lblAddress
        '
        Me.lblAddress.AutoSize = True
        Me.lblAddress.Location = New System.Drawing.Point(32, 14)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(50, 13)
        Me.lblAddress.TabIndex = 9
        Me.lblAddress.Text = "&Address:"
        '
        'radManualConfiguration
        '
        Me.radManualConfiguration.AutoSize = True
        Me.radManualConfiguration.Location = New System.Drawing.Point(13, 32)
        Me.radManualConfiguration.Name = "radManualConfiguration"
        Me.radManualConfiguration.Size = New System.Drawing.Size(125, 17)
        Me.radManualConfiguration.TabIndex = 7
        Me.radManualConfiguration.Text = "Ma&nual configuration"
        Me.radManualConfiguration.UseVisualStyleBackColor = True
        '
        'radDetectSettings
        '
        Me.radDetectSettings.AutoSize = True
        Me.radDetectSettings.Checked = True
        Me.radDetectSettings.Location = New System.Drawing.Point(13, 9)
        Me.radDetectSettings.Name = "radDetectSettings"
        Me.radDetectSettings.Size = New System.Drawing.Size(164, 17)
        Me.radDetectSettings.TabIndex = 6
        Me.radDetectSettings.TabStop = True
        Me.radDetectSettings.Text = "&Detect settings automatically"
        Me.radDetectSettings.UseVisualStyleBackColor = True
        '
        'lblProxySettings
        '
        Me.lblProxySettings.AutoSize = True
        Me.lblProxySettings.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProxySettings.Location = New System.Drawing.Point(12, 127)
        Me.lblProxySettings.Name = "lblProxySettings"
        Me.lblProxySettings.Size = New System.Drawing.Size(89, 13)
        Me.lblProxySettings.TabIndex = 4
        Me.lblProxySettings.Text = "Proxy settings"
        '
        'lblWhenTo
        '
        Me.lblWhenTo.AutoSize = True
        Me.lblWhenTo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWhenTo.Location = New System.Drawing.Point(12, 9)
        Me.lblWhenTo.Name = "lblWhenTo"
        Me.lblWhenTo.Size = New System.Drawing.Size(90, 13)
        Me.lblWhenTo.TabIndex = 0
        Me.lblWhenTo.Text = "When to check"
        '
        'radAutomaticallyCheck
        '
        Me.radAutomaticallyCheck.AutoSize = True
        Me.radAutomaticallyCheck.Checked = True
        Me.radAutomaticallyCheck.Location = New System.Drawing.Point(28, 34)
        Me.radAutomaticallyCheck.Name = "radAutomaticallyCheck"
        Me.radAutomaticallyCheck.Size = New System.Drawing.Size(178, 17)
        Me.radAutomaticallyCheck.TabIndex = 1
        Me.radAutomaticallyCheck.TabStop = True
        Me.radAutomaticallyCheck.Text = "Au&tomatically check for updates"
        Me.radAutomaticallyCheck.UseVisualStyleBackColor = True
        '
        'radManuallyCheck
        '
        Me.radManuallyCheck.AutoSize = True
        Me.radManuallyCheck.Location = New System.Drawing.Point(28, 57)
        Me.radManuallyCheck.Name = "radManuallyCheck"
        Me.radManuallyCheck.Size = New System.Drawing.Size(156, 17)
        Me.radManuallyCheck.TabIndex = 2
        Me.radManuallyCheck.Text = "&Manually check for updates"
        Me.radManuallyCheck.UseVisualStyleBackColor = True
        '
        'ctlPane_General_Update
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.radManuallyCheck)
        Me.Controls.Add(Me.radAutomaticallyCheck)
        Me.Controls.Add(Me.lblWhenTo)
        Me.Controls.Add(Me.lblProxySettings)
        Me.Controls.Add(Me.pnlPanel1)
        Me.Controls.Add(Me.btnCheckNow)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_General_Update"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.pnlPanel1.ResumeLayout(False)
        Me.pnlPanel1.PerformLayout()
        Me.pnlPanel2.ResumeLayout(False)
        Me.pnlPanel2.PerformLayout()
        Me.pnlPanel3.ResumeLayout(False)
        Me.pnlPanel3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCheckNow As System.Windows.Forms.Button
    Friend WithEvents pnlPanel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlPanel2 As System.Windows.Forms.Panel
    Friend WithEvents pnlPanel3 As System.Windows.Forms.Panel
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents chkProxyRequires As System.Windows.Forms.CheckBox
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents radManualConfiguration As System.Windows.Forms.RadioButton
    Friend WithEvents radDetectSettings As System.Windows.Forms.RadioButton
    Friend WithEvents lblProxySettings As System.Windows.Forms.Label
    Friend WithEvents lblWhenTo As System.Windows.Forms.Label
    Friend WithEvents radAutomaticallyCheck As System.Windows.Forms.RadioButton
    Friend WithEvents radManuallyCheck As System.Windows.Forms.RadioButton
End Class
