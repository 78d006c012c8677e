<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_Keyboard_Shortcuts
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Image As System.Windows.Forms.PictureBox
    Friend WithEvents ClickHere As System.Windows.Forms.Label
    Friend WithEvents ClickHere1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlPane_Keyboard_Shortcuts))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Image = New System.Windows.Forms.PictureBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.ClickHere = New System.Windows.Forms.Label
        Me.ClickHere1 = New System.Windows.Forms.LinkLabel
        Me.Label4 = New System.Windows.Forms.Label
        CType(Me.Image, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(38, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(367, 44)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "You can set shortcut keys for frequently used CodeSMART commands just like for an" & _
            "y other environment commands, using the Keyboard page of the Visual Studio Optio" & _
            "ns dialog box. "
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(38, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(367, 30)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "CodeSMART command shortcuts are not available with any of the default keyboard ma" & _
            "pping schemes."
        '
        'Image
        '
        Me.Image.Image = CType(resources.GetObject("Image.Image"), System.Drawing.Image)
        Me.Image.Location = New System.Drawing.Point(10, 9)
        Me.Image.Name = "Image"
        Me.Image.Size = New System.Drawing.Size(17, 16)
        Me.Image.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Image.TabIndex = 10
        Me.Image.TabStop = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(38, 113)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(367, 59)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'ClickHere
        '
        Me.ClickHere.AutoSize = True
        Me.ClickHere.Location = New System.Drawing.Point(87, 183)
        Me.ClickHere.Name = "ClickHere"
        Me.ClickHere.Size = New System.Drawing.Size(322, 13)
        Me.ClickHere.TabIndex = 4
        Me.ClickHere.Text = " for details on how to customize the CodeSMART"
        '
        'ClickHere1
        '
        Me.ClickHere1.AutoSize = True
        Me.ClickHere1.Location = New System.Drawing.Point(38, 183)
        Me.ClickHere1.Name = "ClickHere1"
        Me.ClickHere1.Size = New System.Drawing.Size(53, 13)
        Me.ClickHere1.TabIndex = 3
        Me.ClickHere1.TabStop = True
        Me.ClickHere1.Text = "Click here"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(38, 196)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "keyboard shortcuts."
        '
        'ctlPane_Keyboard_Shortcuts
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.Controls.Add(Me.ClickHere1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ClickHere)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Image)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Keyboard_Shortcuts"
        Me.Size = New System.Drawing.Size(422, 409)
        CType(Me.Image, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
