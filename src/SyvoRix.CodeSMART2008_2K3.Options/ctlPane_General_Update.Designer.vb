Partial Class ctlPane_General_Update
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.btnCheckNow = New System.Windows.Forms.Button()
        Me.lblWhenTo = New System.Windows.Forms.Label()
        Me.radAutomaticallyCheck = New System.Windows.Forms.RadioButton()
        Me.radManuallyCheck = New System.Windows.Forms.RadioButton()
        Me.lblProxySettings = New System.Windows.Forms.Label()
        Me.pnlPanel1 = New System.Windows.Forms.Panel()
        Me.pnlPanel2 = New System.Windows.Forms.Panel()
        Me.pnlPanel3 = New System.Windows.Forms.Panel()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.chkProxyRequires = New System.Windows.Forms.CheckBox()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.txtAddress = New System.Windows.Forms.TextBox()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.radManualConfiguration = New System.Windows.Forms.RadioButton()
        Me.radDetectSettings = New System.Windows.Forms.RadioButton()
        Me.pnlPanel1.SuspendLayout()
        Me.pnlPanel2.SuspendLayout()
        Me.pnlPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCheckNow
        '
        Me.btnCheckNow.Location = New System.Drawing.Point(28, 81)
        Me.btnCheckNow.Name = "btnCheckNow"
        Me.btnCheckNow.Size = New System.Drawing.Size(76, 23)
        Me.btnCheckNow.TabIndex = 3
        Me.btnCheckNow.Text = "&Check Now"
        '
        'lblWhenTo
        '
        Me.lblWhenTo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWhenTo.Location = New System.Drawing.Point(12, 9)
        Me.lblWhenTo.Name = "lblWhenTo"
        Me.lblWhenTo.Size = New System.Drawing.Size(88, 16)
        Me.lblWhenTo.TabIndex = 0
        Me.lblWhenTo.Text = "When to check"
        '
        'radAutomaticallyCheck
        '
        Me.radAutomaticallyCheck.Checked = True
        Me.radAutomaticallyCheck.Location = New System.Drawing.Point(28, 34)
        Me.radAutomaticallyCheck.Name = "radAutomaticallyCheck"
        Me.radAutomaticallyCheck.Size = New System.Drawing.Size(200, 15)
        Me.radAutomaticallyCheck.TabIndex = 1
        Me.radAutomaticallyCheck.TabStop = True
        Me.radAutomaticallyCheck.Text = "&Automatically check for updates"
        '
        'radManuallyCheck
        '
        Me.radManuallyCheck.Location = New System.Drawing.Point(28, 57)
        Me.radManuallyCheck.Name = "radManuallyCheck"
        Me.radManuallyCheck.Size = New System.Drawing.Size(164, 16)
        Me.radManuallyCheck.TabIndex = 2
        Me.radManuallyCheck.Text = "&Manually check for updates"
        '
        'lblProxySettings
        '
        Me.lblProxySettings.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProxySettings.Location = New System.Drawing.Point(12, 124)
        Me.lblProxySettings.Name = "lblProxySettings"
        Me.lblProxySettings.Size = New System.Drawing.Size(80, 16)
        Me.lblProxySettings.TabIndex = 4
        Me.lblProxySettings.Text = "Proxy settings"
        '
        'pnlPanel1
        '
        Me.pnlPanel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlPanel2, Me.radManualConfiguration, Me.radDetectSettings})
        Me.pnlPanel1.Location = New System.Drawing.Point(15, 140)
        Me.pnlPanel1.Name = "pnlPanel1"
        Me.pnlPanel1.Size = New System.Drawing.Size(401, 216)
        Me.pnlPanel1.TabIndex = 5
        '
        'pnlPanel2
        '
        Me.pnlPanel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlPanel3, Me.chkProxyRequires, Me.txtPort, Me.lblPort, Me.txtAddress, Me.lblAddress})
        Me.pnlPanel2.Location = New System.Drawing.Point(0, 56)
        Me.pnlPanel2.Name = "pnlPanel2"
        Me.pnlPanel2.Size = New System.Drawing.Size(400, 152)
        Me.pnlPanel2.TabIndex = 8
        '
        'pnlPanel3
        '
        Me.pnlPanel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtPassword, Me.lblPassword, Me.txtUserName, Me.lblUserName})
        Me.pnlPanel3.Location = New System.Drawing.Point(3, 59)
        Me.pnlPanel3.Name = "pnlPanel3"
        Me.pnlPanel3.Size = New System.Drawing.Size(397, 85)
        Me.pnlPanel3.TabIndex = 14
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(137, 32)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(245, 21)
        Me.txtPassword.TabIndex = 18
        Me.txtPassword.Text = ""
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(69, 35)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(55, 14)
        Me.lblPassword.TabIndex = 17
        Me.lblPassword.Text = "&Password:"
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(137, 1)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(245, 21)
        Me.txtUserName.TabIndex = 16
        Me.txtUserName.Text = ""
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Location = New System.Drawing.Point(69, 4)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(62, 14)
        Me.lblUserName.TabIndex = 15
        Me.lblUserName.Text = "&User name:"
        '
        'chkProxyRequires
        '
        Me.chkProxyRequires.Location = New System.Drawing.Point(35, 38)
        Me.chkProxyRequires.Name = "chkProxyRequires"
        Me.chkProxyRequires.Size = New System.Drawing.Size(184, 16)
        Me.chkProxyRequires.TabIndex = 13
        Me.chkProxyRequires.Text = "P&roxy requires authentication"
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(353, 11)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(32, 21)
        Me.txtPort.TabIndex = 12
        Me.txtPort.Text = ""
        Me.txtPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(321, 14)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(24, 14)
        Me.lblPort.TabIndex = 11
        Me.lblPort.Text = "P&ort"
        '
        'txtAddress
        '
        Me.txtAddress.Location = New System.Drawing.Point(88, 11)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.Size = New System.Drawing.Size(221, 21)
        Me.txtAddress.TabIndex = 10
        Me.txtAddress.Text = ""
        '
        'lblAddress
        '
        Me.lblAddress.AutoSize = True
        Me.lblAddress.Location = New System.Drawing.Point(32, 14)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(48, 14)
        Me.lblAddress.TabIndex = 9
        Me.lblAddress.Text = "A&ddress:"
        '
        'radManualConfiguration
        '
        Me.radManualConfiguration.Location = New System.Drawing.Point(13, 32)
        Me.radManualConfiguration.Name = "radManualConfiguration"
        Me.radManualConfiguration.Size = New System.Drawing.Size(184, 16)
        Me.radManualConfiguration.TabIndex = 7
        Me.radManualConfiguration.Text = "Ma&nual configuration"
        '
        'radDetectSettings
        '
        Me.radDetectSettings.Checked = True
        Me.radDetectSettings.Location = New System.Drawing.Point(13, 9)
        Me.radDetectSettings.Name = "radDetectSettings"
        Me.radDetectSettings.Size = New System.Drawing.Size(184, 16)
        Me.radDetectSettings.TabIndex = 6
        Me.radDetectSettings.TabStop = True
        Me.radDetectSettings.Text = "D&etect settings automatically"
        '
        'ctlPane_General_Update
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlPanel1, Me.lblProxySettings, Me.radManuallyCheck, Me.radAutomaticallyCheck, Me.lblWhenTo, Me.btnCheckNow})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_General_Update"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.pnlPanel1.ResumeLayout(False)
        Me.pnlPanel2.ResumeLayout(False)
        Me.pnlPanel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents pnlPanel1 As System.Windows.Forms.Panel
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents radManualConfiguration As System.Windows.Forms.RadioButton
    Friend WithEvents btnCheckNow As System.Windows.Forms.Button
    Friend WithEvents lblWhenTo As System.Windows.Forms.Label
    Friend WithEvents radAutomaticallyCheck As System.Windows.Forms.RadioButton
    Friend WithEvents radManuallyCheck As System.Windows.Forms.RadioButton
    Friend WithEvents radDetectSettings As System.Windows.Forms.RadioButton
    Friend WithEvents lblProxySettings As System.Windows.Forms.Label
    Friend WithEvents pnlPanel2 As System.Windows.Forms.Panel
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents pnlPanel3 As System.Windows.Forms.Panel
    Friend WithEvents chkProxyRequires As System.Windows.Forms.CheckBox
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblAddress As System.Windows.Forms.Label

End Class
