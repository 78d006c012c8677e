<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_Interface_Font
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
        Me.radExplorerDefault = New System.Windows.Forms.RadioButton()
        Me.radExplorerCustom = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.radResultCustom = New System.Windows.Forms.RadioButton()
        Me.radResultDefault = New System.Windows.Forms.RadioButton()
        Me.pnlResult = New System.Windows.Forms.Panel()
        Me.lblLabel2 = New System.Windows.Forms.Label()
        Me.PicImage = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.PicImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'radExplorerDefault
        '
        Me.radExplorerDefault.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radExplorerDefault.Location = New System.Drawing.Point(233, 9)
        Me.radExplorerDefault.Name = "radExplorerDefault"
        Me.radExplorerDefault.Size = New System.Drawing.Size(85, 15)
        Me.radExplorerDefault.TabIndex = 4
        Me.radExplorerDefault.Text = "Defa&ult font"
        '
        'radExplorerCustom
        '
        Me.radExplorerCustom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radExplorerCustom.Location = New System.Drawing.Point(233, 33)
        Me.radExplorerCustom.Name = "radExplorerCustom"
        Me.radExplorerCustom.Size = New System.Drawing.Size(98, 15)
        Me.radExplorerCustom.TabIndex = 3
        Me.radExplorerCustom.Text = "&Custom font"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.Panel2.CausesValidation = False
        Me.Panel2.Location = New System.Drawing.Point(218, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(2, 90)
        Me.Panel2.TabIndex = 5
        '
        'radResultCustom
        '
        Me.radResultCustom.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radResultCustom.Location = New System.Drawing.Point(0, 24)
        Me.radResultCustom.Name = "radResultCustom"
        Me.radResultCustom.Size = New System.Drawing.Size(98, 15)
        Me.radResultCustom.TabIndex = 7
        Me.radResultCustom.Text = "Cust&om font"
        '
        'radResultDefault
        '
        Me.radResultDefault.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radResultDefault.Location = New System.Drawing.Point(0, 0)
        Me.radResultDefault.Name = "radResultDefault"
        Me.radResultDefault.Size = New System.Drawing.Size(85, 15)
        Me.radResultDefault.TabIndex = 10
        Me.radResultDefault.Text = "Defa&ult font"
        '
        'lblLabel2
        '
        Me.lblLabel2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabel2.Location = New System.Drawing.Point(120, 8)
        Me.lblLabel2.Name = "lblLabel2"
        Me.lblLabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabel2.Size = New System.Drawing.Size(550, 40)
        Me.lblLabel2.TabIndex = 1
        Me.lblLabel2.Text = "Note: Your changing your font style settings will not have an effect on the fonts " & _
            "used in the actual CodeSMART solution code."
        '
        'PicImage
        '
        Me.PicImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PicImage.ErrorImage = Nothing
        Me.PicImage.InitialImage = Nothing
        Me.PicImage.Location = New System.Drawing.Point(8, 10)
        Me.PicImage.Name = "PicImage"
        Me.PicImage.Size = New System.Drawing.Size(37, 43)
        Me.PicImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicImage.TabIndex = 3
        Me.PicImage.TabStop = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(239, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Results toolwindow:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(120, 60)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Explorer toolwindow:"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.Panel1.CausesValidation = False
        Me.Panel1.Location = New System.Drawing.Point(113, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(2, 90)
        Me.Panel1.TabIndex = 0
        '
        'pnlResult
        '
        Me.pnlResult.Controls.Add(Me.radResultCustom)
        Me.pnlResult.Controls.Add(Me.radResultDefault)
        Me.pnlResult.Location = New System.Drawing.Point(250, 9)
        Me.pnlResult.Name = "pnlResult"
        Me.pnlResult.Size = New System.Drawing.Size(98, 39)
        Me.pnlResult.TabIndex = 7
        '
        'ctlPane_Interface_Font
        '
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.radExplorerDefault)
        Me.Controls.Add(Me.radExplorerCustom)
        Me.Controls.Add(Me.pnlResult)
        Me.Controls.Add(Me.lblLabel2)
        Me.Controls.Add(Me.PicImage)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Interface_Font"
        Me.Size = New System.Drawing.Size(676, 348)
        CType(Me.PicImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents radExplorerDefault As System.Windows.Forms.RadioButton
    Friend WithEvents radExplorerCustom As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents radResultCustom As System.Windows.Forms.RadioButton
    Friend WithEvents radResultDefault As System.Windows.Forms.RadioButton
    Friend WithEvents pnlResult As System.Windows.Forms.Panel
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label
    Friend WithEvents PicImage As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
