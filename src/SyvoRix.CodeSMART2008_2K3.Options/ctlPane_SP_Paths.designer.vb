Partial Class ctlPane_SP_Paths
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

    Friend WithEvents pnlMainDic As System.Windows.Forms.Panel

    Friend WithEvents lblMainDic As System.Windows.Forms.Label

    Friend WithEvents pnlCustDic As System.Windows.Forms.Panel

    Friend WithEvents lblCustDic As System.Windows.Forms.Label

    Friend WithEvents llbMain As System.Windows.Forms.LinkLabel

    Friend WithEvents llbCust As System.Windows.Forms.LinkLabel

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlMainDic = New System.Windows.Forms.Panel
        Me.lblMainDic = New System.Windows.Forms.Label
        Me.pnlCustDic = New System.Windows.Forms.Panel
        Me.lblCustDic = New System.Windows.Forms.Label
        Me.llbMain = New System.Windows.Forms.LinkLabel
        Me.llbCust = New System.Windows.Forms.LinkLabel
        Me.pnlMainDic.SuspendLayout()
        Me.pnlCustDic.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(195, 14)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Location of the &main dictionary file(s):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(193, 14)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Location of the c&ustom dictionary file:"
        '
        'pnlMainDic
        '
        Me.pnlMainDic.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblMainDic})
        Me.pnlMainDic.Location = New System.Drawing.Point(12, 26)
        Me.pnlMainDic.Name = "pnlMainDic"
        Me.pnlMainDic.Size = New System.Drawing.Size(394, 30)
        Me.pnlMainDic.TabIndex = 2
        '
        'lblMainDic
        '
        Me.lblMainDic.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMainDic.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMainDic.Name = "lblMainDic"
        Me.lblMainDic.Size = New System.Drawing.Size(394, 30)
        Me.lblMainDic.TabIndex = 3
        Me.lblMainDic.Text = "Label3"
        '
        'pnlCustDic
        '
        Me.pnlCustDic.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblCustDic})
        Me.pnlCustDic.Location = New System.Drawing.Point(12, 97)
        Me.pnlCustDic.Name = "pnlCustDic"
        Me.pnlCustDic.Size = New System.Drawing.Size(394, 32)
        Me.pnlCustDic.TabIndex = 6
        '
        'lblCustDic
        '
        Me.lblCustDic.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCustDic.Name = "lblCustDic"
        Me.lblCustDic.Size = New System.Drawing.Size(394, 32)
        Me.lblCustDic.TabIndex = 7
        Me.lblCustDic.Text = "Label3"
        '
        'llbMain
        '
        Me.llbMain.ActiveLinkColor = System.Drawing.Color.Blue
        Me.llbMain.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.llbMain.LinkColor = System.Drawing.Color.Black
        Me.llbMain.Location = New System.Drawing.Point(359, 9)
        Me.llbMain.Name = "llbMain"
        Me.llbMain.Size = New System.Drawing.Size(50, 16)
        Me.llbMain.TabIndex = 1
        Me.llbMain.TabStop = True
        Me.llbMain.Text = "[Change]"
        '
        'llbCust
        '
        Me.llbCust.ActiveLinkColor = System.Drawing.Color.Blue
        Me.llbCust.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.llbCust.LinkColor = System.Drawing.Color.Black
        Me.llbCust.Location = New System.Drawing.Point(359, 80)
        Me.llbCust.Name = "llbCust"
        Me.llbCust.Size = New System.Drawing.Size(50, 16)
        Me.llbCust.TabIndex = 5
        Me.llbCust.TabStop = True
        Me.llbCust.Text = "[Change]"
        '
        'ctlPane_SP_Paths
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.llbCust, Me.llbMain, Me.pnlCustDic, Me.pnlMainDic, Me.Label2, Me.Label1})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_SP_Paths"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.pnlMainDic.ResumeLayout(False)
        Me.pnlCustDic.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
