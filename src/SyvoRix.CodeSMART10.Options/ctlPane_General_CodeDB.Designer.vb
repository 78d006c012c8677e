<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_General_CodeDB
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblPersonalDbPath As System.Windows.Forms.Label
    Friend WithEvents lblTeamDBPath As System.Windows.Forms.Label
    Friend WithEvents lblPersonalDBStatus As System.Windows.Forms.Label
    Friend WithEvents lblTeamDBStatus As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents chkDontUsePrivateDBEngine As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseSpecialLoginIdentification As System.Windows.Forms.CheckBox

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Control Designer
    ' It can be modified using the Control Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblPersonalDbPath = New System.Windows.Forms.Label()
        Me.lblTeamDBPath = New System.Windows.Forms.Label()
        Me.chkDontUsePrivateDBEngine = New System.Windows.Forms.CheckBox()
        Me.chkUseSpecialLoginIdentification = New System.Windows.Forms.CheckBox()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblPersonalDBStatus = New System.Windows.Forms.Label()
        Me.lblTeamDBStatus = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.llbDbPathPers = New System.Windows.Forms.LinkLabel()
        Me.llbDbPathTeam = New System.Windows.Forms.LinkLabel()
        Me.pnlTeam = New System.Windows.Forms.Panel()
        Me.lblLabelPathTeam = New System.Windows.Forms.Label()
        Me.pnlPersonal = New System.Windows.Forms.Panel()
        Me.lblLabelPathPersonal = New System.Windows.Forms.Label()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTeam.SuspendLayout()
        Me.pnlPersonal.SuspendLayout()
        Me.SuspendLayout()
        'lblPersonalDbPath
        Me.lblPersonalDbPath.AutoSize = True
        Me.lblPersonalDbPath.Location = New System.Drawing.Point(12, 9)
        Me.lblPersonalDbPath.Name = "lblPersonalDbPath"
        Me.lblPersonalDbPath.Size = New System.Drawing.Size(172, 13)
        Me.lblPersonalDbPath.TabIndex = 0
        Me.lblPersonalDbPath.Text = "Location of the '&Personal.mdb' file:"
        'lblTeamDBPath
        Me.lblTeamDBPath.AutoSize = True
        Me.lblTeamDBPath.Location = New System.Drawing.Point(12, 79)
        Me.lblTeamDBPath.Name = "lblTeamDBPath"
        Me.lblTeamDBPath.Size = New System.Drawing.Size(157, 13)
        Me.lblTeamDBPath.TabIndex = 7
        Me.lblTeamDBPath.Text = "Location of the '&Team.mdb' file:"
        'chkDontUsePrivateDBEngine
        Me.chkDontUsePrivateDBEngine.AutoSize = True
        Me.chkDontUsePrivateDBEngine.Location = New System.Drawing.Point(12, 150)
        Me.chkDontUsePrivateDBEngine.Name = "chkDontUsePrivateDBEngine"
        Me.chkDontUsePrivateDBEngine.Size = New System.Drawing.Size(186, 17)
        Me.chkDontUsePrivateDBEngine.TabIndex = 14
        Me.chkDontUsePrivateDBEngine.Text = "&Do not use a PrivDBEngine object"
        'chkUseSpecialLoginIdentification
        Me.chkUseSpecialLoginIdentification.AutoSize = True
        Me.chkUseSpecialLoginIdentification.Location = New System.Drawing.Point(12, 178)
        Me.chkUseSpecialLoginIdentification.Name = "chkUseSpecialLoginIdentification"
        Me.chkUseSpecialLoginIdentification.Size = New System.Drawing.Size(168, 17)
        Me.chkUseSpecialLoginIdentification.TabIndex = 15
        Me.chkUseSpecialLoginIdentification.Text = "&Use special login identification"
        Me.chkUseSpecialLoginIdentification.Visible = False
        'lblUserName
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Enabled = False
        Me.lblUserName.Location = New System.Drawing.Point(33, 207)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(62, 13)
        Me.lblUserName.TabIndex = 16
        Me.lblUserName.Text = "User &name:"
        Me.lblUserName.Visible = False
        'lblPassword
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Enabled = False
        Me.lblPassword.Location = New System.Drawing.Point(33, 232)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(57, 13)
        Me.lblPassword.TabIndex = 18
        Me.lblPassword.Text = "Pass&word:"
        Me.lblPassword.Visible = False
        'txtUserName
        Me.txtUserName.Enabled = False
        Me.txtUserName.Location = New System.Drawing.Point(101, 205)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(123, 21)
        Me.txtUserName.TabIndex = 17
        Me.txtUserName.Visible = False
        'txtPassword
        Me.txtPassword.Enabled = False
        Me.txtPassword.Location = New System.Drawing.Point(101, 230)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(124, 21)
        Me.txtPassword.TabIndex = 19
        Me.txtPassword.Visible = False
        'lblPersonalDBStatus
        Me.lblPersonalDBStatus.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPersonalDBStatus.Location = New System.Drawing.Point(12, 60)
        Me.lblPersonalDBStatus.Name = "lblPersonalDBStatus"
        Me.lblPersonalDBStatus.Size = New System.Drawing.Size(394, 11)
        Me.lblPersonalDBStatus.TabIndex = 6
        Me.lblPersonalDBStatus.Text = "Xx"
        Me.lblPersonalDBStatus.TextAlign = System.Drawing.ContentAlignment.TopRight
        'lblTeamDBStatus
        Me.lblTeamDBStatus.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTeamDBStatus.Location = New System.Drawing.Point(12, 129)
        Me.lblTeamDBStatus.Name = "lblTeamDBStatus"
        Me.lblTeamDBStatus.Size = New System.Drawing.Size(394, 11)
        Me.lblTeamDBStatus.TabIndex = 13
        Me.lblTeamDBStatus.Text = "Xx"
        Me.lblTeamDBStatus.TextAlign = System.Drawing.ContentAlignment.TopRight
        'ErrorProvider1
        Me.ErrorProvider1.ContainerControl = Me
        'llbDbPathPers
        Me.llbDbPathPers.ActiveLinkColor = System.Drawing.Color.Blue
        Me.llbDbPathPers.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.llbDbPathPers.LinkColor = System.Drawing.Color.Black
        Me.llbDbPathPers.Location = New System.Drawing.Point(359, 9)
        Me.llbDbPathPers.Name = "llbDbPathPers"
        Me.llbDbPathPers.Size = New System.Drawing.Size(52, 14)
        Me.llbDbPathPers.TabIndex = 1
        Me.llbDbPathPers.TabStop = True
        Me.llbDbPathPers.Text = "[Change]"
        'llbDbPathTeam
        Me.llbDbPathTeam.ActiveLinkColor = System.Drawing.Color.Blue
        Me.llbDbPathTeam.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.llbDbPathTeam.LinkColor = System.Drawing.Color.Black
        Me.llbDbPathTeam.Location = New System.Drawing.Point(359, 79)
        Me.llbDbPathTeam.Name = "llbDbPathTeam"
        Me.llbDbPathTeam.Size = New System.Drawing.Size(52, 14)
        Me.llbDbPathTeam.TabIndex = 8
        Me.llbDbPathTeam.TabStop = True
        Me.llbDbPathTeam.Text = "[Change]"
        'pnlTeam
        Me.pnlTeam.Controls.Add(Me.lblLabelPathTeam)
        Me.pnlTeam.Location = New System.Drawing.Point(12, 95)
        Me.pnlTeam.Name = "pnlTeam"
        Me.pnlTeam.Size = New System.Drawing.Size(394, 30)
        Me.pnlTeam.TabIndex = 9
        'lblLabelPathTeam
        Me.lblLabelPathTeam.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLabelPathTeam.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabelPathTeam.Location = New System.Drawing.Point(0, 0)
        Me.lblLabelPathTeam.Name = "lblLabelPathTeam"
        Me.lblLabelPathTeam.Size = New System.Drawing.Size(394, 30)
        Me.lblLabelPathTeam.TabIndex = 10
        Me.lblLabelPathTeam.Text = "Xxxxxxxxx"
        'pnlPersonal
        Me.pnlPersonal.Controls.Add(Me.lblLabelPathPersonal)
        Me.pnlPersonal.Location = New System.Drawing.Point(12, 26)
        Me.pnlPersonal.Name = "pnlPersonal"
        Me.pnlPersonal.Size = New System.Drawing.Size(394, 30)
        Me.pnlPersonal.TabIndex = 2
        'lblLabelPathPersonal
        Me.lblLabelPathPersonal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLabelPathPersonal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabelPathPersonal.Location = New System.Drawing.Point(0, 0)
        Me.lblLabelPathPersonal.Name = "lblLabelPathPersonal"
        Me.lblLabelPathPersonal.Size = New System.Drawing.Size(394, 30)
        Me.lblLabelPathPersonal.TabIndex = 3
        Me.lblLabelPathPersonal.Text = "Yyyyy"
        'ctlPane_General_CodeDB
        Me.Controls.Add(Me.pnlPersonal)
        Me.Controls.Add(Me.pnlTeam)
        Me.Controls.Add(Me.chkDontUsePrivateDBEngine)
        Me.Controls.Add(Me.llbDbPathTeam)
        Me.Controls.Add(Me.llbDbPathPers)
        Me.Controls.Add(Me.lblTeamDBStatus)
        Me.Controls.Add(Me.lblPersonalDBStatus)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.chkUseSpecialLoginIdentification)
        Me.Controls.Add(Me.lblTeamDBPath)
        Me.Controls.Add(Me.lblPersonalDbPath)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Name = "ctlPane_General_CodeDB"
        Me.Size = New System.Drawing.Size(422, 409)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTeam.ResumeLayout(False)
        Me.pnlPersonal.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents llbDbPathPers As System.Windows.Forms.LinkLabel
    Friend WithEvents llbDbPathTeam As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlTeam As System.Windows.Forms.Panel
    Friend WithEvents lblLabelPathTeam As System.Windows.Forms.Label
    Friend WithEvents pnlPersonal As System.Windows.Forms.Panel
    Friend WithEvents lblLabelPathPersonal As System.Windows.Forms.Label

End Class
