Option Strict Off
Option Explicit On

Partial Class ctlPane_CodingTools_TextSuggest
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.chkEnableText = New System.Windows.Forms.CheckBox
        Me.chkADd = New System.Windows.Forms.CheckBox
        Me.chkAddStatements = New System.Windows.Forms.CheckBox
        Me.chkAddUser = New System.Windows.Forms.CheckBox
        Me.lblMaximumNumber = New System.Windows.Forms.Label
        Me.textMaxList = New System.Windows.Forms.TextBox
        Me.lblLabel1 = New System.Windows.Forms.Label
        Me.lblMAximum = New System.Windows.Forms.Label
        Me.textMaxCol = New System.Windows.Forms.TextBox
        Me.lblLabel2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'chkEnableText
        '
        Me.chkEnableText.Location = New System.Drawing.Point(12, 9)
        Me.chkEnableText.Name = "chkEnableText"
        Me.chkEnableText.Size = New System.Drawing.Size(180, 16)
        Me.chkEnableText.TabIndex = 0
        Me.chkEnableText.Text = "&Enable the SmartComplete list"
        '
        'chkADd
        '
        Me.chkADd.Location = New System.Drawing.Point(28, 36)
        Me.chkADd.Name = "chkADd"
        Me.chkADd.Size = New System.Drawing.Size(286, 16)
        Me.chkADd.TabIndex = 1
        Me.chkADd.Text = "Show co&ntrol statements"
        '
        'chkAddStatements
        '
        Me.chkAddStatements.Location = New System.Drawing.Point(28, 64)
        Me.chkAddStatements.Name = "chkAddStatements"
        Me.chkAddStatements.Size = New System.Drawing.Size(282, 16)
        Me.chkAddStatements.TabIndex = 2
        Me.chkAddStatements.Text = "Show other &keywords and statements"
        '
        'chkAddUser
        '
        Me.chkAddUser.Location = New System.Drawing.Point(28, 92)
        Me.chkAddUser.Name = "chkAddUser"
        Me.chkAddUser.Size = New System.Drawing.Size(284, 16)
        Me.chkAddUser.TabIndex = 3
        Me.chkAddUser.Text = "Show &user defined statements"
        '
        'lblMaximumNumber
        '
        Me.lblMaximumNumber.Location = New System.Drawing.Point(27, 121)
        Me.lblMaximumNumber.Name = "lblMaximumNumber"
        Me.lblMaximumNumber.Size = New System.Drawing.Size(184, 16)
        Me.lblMaximumNumber.TabIndex = 4
        Me.lblMaximumNumber.Text = "&Maximum number of list elements:"
        '
        'textMaxList
        '
        Me.textMaxList.Location = New System.Drawing.Point(203, 118)
        Me.textMaxList.Name = "textMaxList"
        Me.textMaxList.Size = New System.Drawing.Size(32, 21)
        Me.textMaxList.TabIndex = 5
        Me.textMaxList.Text = ""
        Me.textMaxList.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblLabel1
        '
        Me.lblLabel1.Location = New System.Drawing.Point(244, 121)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(48, 16)
        Me.lblLabel1.TabIndex = 6
        Me.lblLabel1.Text = "(2 - 20)"
        '
        'lblMAximum
        '
        Me.lblMAximum.Location = New System.Drawing.Point(27, 151)
        Me.lblMAximum.Name = "lblMAximum"
        Me.lblMAximum.Size = New System.Drawing.Size(184, 16)
        Me.lblMAximum.TabIndex = 7
        Me.lblMAximum.Text = "M&aximum column length (in chars):"
        '
        'textMaxCol
        '
        Me.textMaxCol.Location = New System.Drawing.Point(203, 148)
        Me.textMaxCol.Name = "textMaxCol"
        Me.textMaxCol.Size = New System.Drawing.Size(32, 21)
        Me.textMaxCol.TabIndex = 8
        Me.textMaxCol.Text = ""
        Me.textMaxCol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblLabel2
        '
        Me.lblLabel2.Location = New System.Drawing.Point(244, 151)
        Me.lblLabel2.Name = "lblLabel2"
        Me.lblLabel2.Size = New System.Drawing.Size(56, 16)
        Me.lblLabel2.TabIndex = 9
        Me.lblLabel2.Text = "(30 - 100)"
        '
        'ctlPane_CodingTools_TextSuggest
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblLabel2, Me.textMaxCol, Me.lblMAximum, Me.lblLabel1, Me.textMaxList, Me.lblMaximumNumber, Me.chkAddUser, Me.chkAddStatements, Me.chkADd, Me.chkEnableText})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CodingTools_TextSuggest"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents chkEnableText As System.Windows.Forms.CheckBox
    Friend WithEvents chkADd As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddStatements As System.Windows.Forms.CheckBox
    Friend WithEvents textMaxCol As System.Windows.Forms.TextBox
    Friend WithEvents chkAddUser As System.Windows.Forms.CheckBox
    Friend WithEvents lblMaximumNumber As System.Windows.Forms.Label
    Friend WithEvents lblMAximum As System.Windows.Forms.Label
    Friend WithEvents textMaxList As System.Windows.Forms.TextBox
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label

End Class
