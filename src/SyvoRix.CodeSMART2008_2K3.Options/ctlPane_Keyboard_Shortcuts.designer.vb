Partial Class ctlPane_Keyboard_Shortcuts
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
        Me.llbClickhere = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblLabel4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Image = New System.Windows.Forms.PictureBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.lblLabel1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'llbClickhere
        '
        Me.llbClickhere.LinkArea = New System.Windows.Forms.LinkArea(12, 21)
        Me.llbClickhere.Location = New System.Drawing.Point(13, 56)
        Me.llbClickhere.Name = "llbClickhere"
        Me.llbClickhere.Size = New System.Drawing.Size(352, 16)
        Me.llbClickhere.TabIndex = 38
        Me.llbClickhere.TabStop = True
        Me.llbClickhere.Text = "For more help o keyboard shortcuts please click here."
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.LightYellow
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(219, 217)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(180, 29)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = " SMART-Surround (NEW)"
        '
        'lblLabel4
        '
        Me.lblLabel4.Location = New System.Drawing.Point(189, 104)
        Me.lblLabel4.Name = "lblLabel4"
        Me.lblLabel4.Size = New System.Drawing.Size(168, 35)
        Me.lblLabel4.TabIndex = 36
        Me.lblLabel4.Text = "Show Me General Existing Functions List"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.LightYellow
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(219, 176)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 24)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "CTRL + E, V"
        '
        'Image
        '
        Me.Image.Image = Global.SyvoRix.CodeSMART2008_2K3.Options.My.Resources.Resources._07__keyboard_shortcuts
        Me.Image.Location = New System.Drawing.Point(8, 104)
        Me.Image.Name = "Image"
        Me.Image.Size = New System.Drawing.Size(168, 128)
        Me.Image.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image.TabIndex = 34
        Me.Image.TabStop = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.LightYellow
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Location = New System.Drawing.Point(219, 145)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 24)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "CTRL + E, A"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(9, 256)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 23)
        Me.Button1.TabIndex = 32
        Me.Button1.Text = "Reset to Default"
        '
        'lblLabel1
        '
        Me.lblLabel1.Location = New System.Drawing.Point(10, 16)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(360, 40)
        Me.lblLabel1.TabIndex = 26
        Me.lblLabel1.Text = "Some of the operations in CodeSMART may only be used via keyboard shortcuts. Cust" & _
            "omize or reset shortcuts as required."
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.LightYellow
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.Location = New System.Drawing.Point(219, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 24)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "CTRL + E, R"
        '
        'ctlPane_Keyboard_Shortcuts
        '
        Me.Controls.Add(Me.llbClickhere)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblLabel4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Image)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lblLabel1)
        Me.Controls.Add(Me.Label4)
        Me.Name = "ctlPane_Keyboard_Shortcuts"
        Me.Size = New System.Drawing.Size(381, 292)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents llbClickhere As System.Windows.Forms.LinkLabel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblLabel4 As System.Windows.Forms.Label
    Friend WithEvents Image As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
