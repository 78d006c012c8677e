Partial Class ctlPane_General_ID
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents optCustomUserName As System.Windows.Forms.RadioButton
    Friend WithEvents optDefaultComputerName As System.Windows.Forms.RadioButton
    Friend WithEvents txtCustomComputerName As System.Windows.Forms.TextBox
    Friend WithEvents optCustomComputerName As System.Windows.Forms.RadioButton
    Friend WithEvents optDefaultUserName As System.Windows.Forms.RadioButton
    Friend WithEvents txtCustomUser As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtCustomUser = New System.Windows.Forms.TextBox()
        Me.txtCustomComputerName = New System.Windows.Forms.TextBox()
        Me.optDefaultUserName = New System.Windows.Forms.RadioButton()
        Me.optCustomUserName = New System.Windows.Forms.RadioButton()
        Me.optCustomComputerName = New System.Windows.Forms.RadioButton()
        Me.optDefaultComputerName = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(106, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Developer name :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Computer name :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(28, 89)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(342, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "The developer name is used for the {UserName} standard parameter."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(28, 200)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(364, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "The computer name is used for the {ComputerName} standard parameter."
        '
        'txtCustomUser
        '
        Me.txtCustomUser.Location = New System.Drawing.Point(125, 59)
        Me.txtCustomUser.Name = "txtCustomUser"
        Me.txtCustomUser.Size = New System.Drawing.Size(275, 21)
        Me.txtCustomUser.TabIndex = 3
        '
        'txtCustomComputerName
        '
        Me.txtCustomComputerName.Location = New System.Drawing.Point(113, 31)
        Me.txtCustomComputerName.Name = "txtCustomComputerName"
        Me.txtCustomComputerName.Size = New System.Drawing.Size(275, 21)
        Me.txtCustomComputerName.TabIndex = 9
        '
        'optDefaultUserName
        '
        Me.optDefaultUserName.AutoSize = True
        Me.optDefaultUserName.Location = New System.Drawing.Point(28, 35)
        Me.optDefaultUserName.Name = "optDefaultUserName"
        Me.optDefaultUserName.Size = New System.Drawing.Size(207, 17)
        Me.optDefaultUserName.TabIndex = 1
        Me.optDefaultUserName.Text = "&Use the currently logged in user name"
        '
        'optCustomUserName
        '
        Me.optCustomUserName.AutoSize = True
        Me.optCustomUserName.Location = New System.Drawing.Point(28, 61)
        Me.optCustomUserName.Name = "optCustomUserName"
        Me.optCustomUserName.Size = New System.Drawing.Size(96, 17)
        Me.optCustomUserName.TabIndex = 2
        Me.optCustomUserName.Text = "Use this &name:"
        '
        'optCustomComputerName
        '
        Me.optCustomComputerName.AutoSize = True
        Me.optCustomComputerName.Location = New System.Drawing.Point(16, 33)
        Me.optCustomComputerName.Name = "optCustomComputerName"
        Me.optCustomComputerName.Size = New System.Drawing.Size(96, 17)
        Me.optCustomComputerName.TabIndex = 8
        Me.optCustomComputerName.Text = "Use &this name:"
        '
        'optDefaultComputerName
        '
        Me.optDefaultComputerName.AutoSize = True
        Me.optDefaultComputerName.Location = New System.Drawing.Point(16, 7)
        Me.optDefaultComputerName.Name = "optDefaultComputerName"
        Me.optDefaultComputerName.Size = New System.Drawing.Size(163, 17)
        Me.optDefaultComputerName.TabIndex = 7
        Me.optDefaultComputerName.Text = "Use the &local computer name"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.optDefaultComputerName)
        Me.Panel1.Controls.Add(Me.optCustomComputerName)
        Me.Panel1.Controls.Add(Me.txtCustomComputerName)
        Me.Panel1.Location = New System.Drawing.Point(12, 140)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(388, 58)
        Me.Panel1.TabIndex = 6
        '
        'ctlPane_General_ID
        '
        Me.Controls.Add(Me.optCustomUserName)
        Me.Controls.Add(Me.optDefaultUserName)
        Me.Controls.Add(Me.txtCustomUser)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_General_ID"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
