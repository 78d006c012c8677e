Partial Class ctlPane_CodingTools_TextSuggest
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

    Friend WithEvents chkEnableText As System.Windows.Forms.CheckBox
    Friend WithEvents chkADd As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddStatements As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddUser As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkEnableText = New System.Windows.Forms.CheckBox
        Me.chkADd = New System.Windows.Forms.CheckBox
        Me.chkAddStatements = New System.Windows.Forms.CheckBox
        Me.chkAddUser = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkEnableText
        '
        Me.chkEnableText.AutoSize = True
        Me.chkEnableText.Location = New System.Drawing.Point(12, 9)
        Me.chkEnableText.Name = "chkEnableText"
        Me.chkEnableText.Size = New System.Drawing.Size(169, 17)
        Me.chkEnableText.TabIndex = 0
        Me.chkEnableText.Text = "&Enable the SmartComplete list"
        '
        'chkADd
        '
        Me.chkADd.AutoSize = True
        Me.chkADd.Location = New System.Drawing.Point(28, 36)
        Me.chkADd.Name = "chkADd"
        Me.chkADd.Size = New System.Drawing.Size(145, 17)
        Me.chkADd.TabIndex = 1
        Me.chkADd.Text = "Show co&ntrol statements"
        '
        'chkAddStatements
        '
        Me.chkAddStatements.AutoSize = True
        Me.chkAddStatements.Location = New System.Drawing.Point(28, 64)
        Me.chkAddStatements.Name = "chkAddStatements"
        Me.chkAddStatements.Size = New System.Drawing.Size(208, 17)
        Me.chkAddStatements.TabIndex = 2
        Me.chkAddStatements.Text = "Show other &keywords and statements"
        '
        'chkAddUser
        '
        Me.chkAddUser.AutoSize = True
        Me.chkAddUser.Location = New System.Drawing.Point(28, 92)
        Me.chkAddUser.Name = "chkAddUser"
        Me.chkAddUser.Size = New System.Drawing.Size(172, 17)
        Me.chkAddUser.TabIndex = 3
        Me.chkAddUser.Text = "Show &user defined statements"
        '
        'ctlPane_CodingTools_TextSuggest
        '
        Me.Controls.Add(Me.chkAddUser)
        Me.Controls.Add(Me.chkAddStatements)
        Me.Controls.Add(Me.chkADd)
        Me.Controls.Add(Me.chkEnableText)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CodingTools_TextSuggest"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
