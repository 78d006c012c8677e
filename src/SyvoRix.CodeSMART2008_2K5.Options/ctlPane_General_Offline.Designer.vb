<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_General_Offline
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

    Friend WithEvents lblDBStatus As System.Windows.Forms.Label
    Friend WithEvents chkAutomaticallyUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents txtAutoSave As System.Windows.Forms.TextBox
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents chkAskFor As System.Windows.Forms.CheckBox
    Friend WithEvents cmdUpdate As System.Windows.Forms.Button
    Friend WithEvents PicImage As System.Windows.Forms.PictureBox
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label
    Friend WithEvents lblOfflineFolder As System.Windows.Forms.Label
    Friend WithEvents pnlPanel1 As System.Windows.Forms.Panel
    Friend WithEvents lblOfflinePath As System.Windows.Forms.Label
    Friend WithEvents llbOffLinePath As System.Windows.Forms.LinkLabel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlPane_General_Offline))
        Me.lblOfflineFolder = New System.Windows.Forms.Label
        Me.lblDBStatus = New System.Windows.Forms.Label
        Me.chkAutomaticallyUpdate = New System.Windows.Forms.CheckBox
        Me.txtAutoSave = New System.Windows.Forms.TextBox
        Me.lblLabel1 = New System.Windows.Forms.Label
        Me.chkAskFor = New System.Windows.Forms.CheckBox
        Me.cmdUpdate = New System.Windows.Forms.Button
        Me.PicImage = New System.Windows.Forms.PictureBox
        Me.lblLabel2 = New System.Windows.Forms.Label
        Me.pnlPanel1 = New System.Windows.Forms.Panel
        Me.lblOfflinePath = New System.Windows.Forms.Label
        Me.llbOffLinePath = New System.Windows.Forms.LinkLabel
        CType(Me.PicImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblOfflineFolder
        '
        Me.lblOfflineFolder.AutoSize = True
        Me.lblOfflineFolder.Location = New System.Drawing.Point(12, 9)
        Me.lblOfflineFolder.Name = "lblOfflineFolder"
        Me.lblOfflineFolder.Size = New System.Drawing.Size(74, 13)
        Me.lblOfflineFolder.TabIndex = 0
        Me.lblOfflineFolder.Text = "Offline &folder:"
        '
        'lblDBStatus
        '
        Me.lblDBStatus.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDBStatus.Location = New System.Drawing.Point(12, 60)
        Me.lblDBStatus.Name = "lblDBStatus"
        Me.lblDBStatus.Size = New System.Drawing.Size(393, 11)
        Me.lblDBStatus.TabIndex = 4
        Me.lblDBStatus.Text = "Xxx"
        Me.lblDBStatus.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkAutomaticallyUpdate
        '
        Me.chkAutomaticallyUpdate.AutoSize = True
        Me.chkAutomaticallyUpdate.Location = New System.Drawing.Point(12, 84)
        Me.chkAutomaticallyUpdate.Name = "chkAutomaticallyUpdate"
        Me.chkAutomaticallyUpdate.Size = New System.Drawing.Size(158, 17)
        Me.chkAutomaticallyUpdate.TabIndex = 5
        Me.chkAutomaticallyUpdate.Text = "Automatically &update every"
        '
        'txtAutoSave
        '
        Me.txtAutoSave.Location = New System.Drawing.Point(170, 82)
        Me.txtAutoSave.Name = "txtAutoSave"
        Me.txtAutoSave.Size = New System.Drawing.Size(28, 21)
        Me.txtAutoSave.TabIndex = 6
        Me.txtAutoSave.Text = "48"
        '
        'lblLabel1
        '
        Me.lblLabel1.AutoSize = True
        Me.lblLabel1.Location = New System.Drawing.Point(205, 86)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(42, 13)
        Me.lblLabel1.TabIndex = 7
        Me.lblLabel1.Text = "hour(s)"
        '
        'chkAskFor
        '
        Me.chkAskFor.AutoSize = True
        Me.chkAskFor.Location = New System.Drawing.Point(39, 110)
        Me.chkAskFor.Name = "chkAskFor"
        Me.chkAskFor.Size = New System.Drawing.Size(225, 17)
        Me.chkAskFor.TabIndex = 8
        Me.chkAskFor.Text = "&Ask for confirmation before every update"
        '
        'cmdUpdate
        '
        Me.cmdUpdate.Location = New System.Drawing.Point(12, 140)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(76, 24)
        Me.cmdUpdate.TabIndex = 9
        Me.cmdUpdate.Text = "Update &now"
        '
        'PicImage
        '
        Me.PicImage.Image = CType(resources.GetObject("PicImage.Image"), System.Drawing.Image)
        Me.PicImage.Location = New System.Drawing.Point(10, 174)
        Me.PicImage.Name = "PicImage"
        Me.PicImage.Size = New System.Drawing.Size(17, 16)
        Me.PicImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicImage.TabIndex = 13
        Me.PicImage.TabStop = False
        '
        'lblLabel2
        '
        Me.lblLabel2.Location = New System.Drawing.Point(29, 175)
        Me.lblLabel2.Name = "lblLabel2"
        Me.lblLabel2.Size = New System.Drawing.Size(379, 81)
        Me.lblLabel2.TabIndex = 10
        Me.lblLabel2.Text = resources.GetString("lblLabel2.Text")
        '
        'pnlPanel1
        '
        Me.pnlPanel1.Controls.Add(Me.lblOfflinePath)
        Me.pnlPanel1.Location = New System.Drawing.Point(12, 26)
        Me.pnlPanel1.Name = "pnlPanel1"
        Me.pnlPanel1.Size = New System.Drawing.Size(394, 30)
        Me.pnlPanel1.TabIndex = 2
        '
        'lblOfflinePath
        '
        Me.lblOfflinePath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOfflinePath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOfflinePath.Location = New System.Drawing.Point(0, 0)
        Me.lblOfflinePath.Name = "lblOfflinePath"
        Me.lblOfflinePath.Size = New System.Drawing.Size(394, 30)
        Me.lblOfflinePath.TabIndex = 3
        Me.lblOfflinePath.Text = "Label1"
        '
        'llbOffLinePath
        '
        Me.llbOffLinePath.ActiveLinkColor = System.Drawing.Color.Blue
        Me.llbOffLinePath.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.llbOffLinePath.LinkColor = System.Drawing.Color.Black
        Me.llbOffLinePath.Location = New System.Drawing.Point(359, 9)
        Me.llbOffLinePath.Name = "llbOffLinePath"
        Me.llbOffLinePath.Size = New System.Drawing.Size(53, 16)
        Me.llbOffLinePath.TabIndex = 1
        Me.llbOffLinePath.TabStop = True
        Me.llbOffLinePath.Text = "[Change]"
        '
        'ctlPane_General_Offline
        '
        Me.Controls.Add(Me.llbOffLinePath)
        Me.Controls.Add(Me.pnlPanel1)
        Me.Controls.Add(Me.lblLabel2)
        Me.Controls.Add(Me.PicImage)
        Me.Controls.Add(Me.cmdUpdate)
        Me.Controls.Add(Me.chkAskFor)
        Me.Controls.Add(Me.lblLabel1)
        Me.Controls.Add(Me.txtAutoSave)
        Me.Controls.Add(Me.chkAutomaticallyUpdate)
        Me.Controls.Add(Me.lblDBStatus)
        Me.Controls.Add(Me.lblOfflineFolder)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Name = "ctlPane_General_Offline"
        Me.Size = New System.Drawing.Size(422, 409)
        CType(Me.PicImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
