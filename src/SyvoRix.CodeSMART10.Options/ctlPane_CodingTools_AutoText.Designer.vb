<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_CodingTools_AutoText
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides Dispose to clean up the component list.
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
        Me.chkAutoText = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkKeys = New System.Windows.Forms.CheckedListBox()
        Me.chkEnableInComments = New System.Windows.Forms.CheckBox()
        Me.chkSpace = New System.Windows.Forms.CheckBox()
        Me.cmbSpace = New System.Windows.Forms.ComboBox()
        Me.chkEnter = New System.Windows.Forms.CheckBox()
        Me.cmbEnter = New System.Windows.Forms.ComboBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.lblLabel2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'chkAutoText
        '
        Me.chkAutoText.AutoSize = True
        Me.chkAutoText.Checked = True
        Me.chkAutoText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoText.Location = New System.Drawing.Point(12, 9)
        Me.chkAutoText.Name = "chkAutoText"
        Me.chkAutoText.Size = New System.Drawing.Size(187, 17)
        Me.chkAutoText.TabIndex = 0
        Me.chkAutoText.Text = "&Enable the CodeSMART AutoText"
        Me.chkAutoText.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(25, 199)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(364, 31)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Beside SPACE and ENTER, &use the following trigger keys (numeric keypad  keys are" & _
    " not supported) :"
        Me.Label1.Visible = False
        '
        'chkKeys
        '
        Me.chkKeys.CheckOnClick = True
        Me.chkKeys.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkKeys.IntegralHeight = False
        Me.chkKeys.Items.AddRange(New Object() {"Up Arrow", "Down Arrow", ". - Period ", ", - Comma", "( - Open Round Bracket", ") - Close Round Bracket", "[ - Open Square Bracket", "] - Close Square Bracket", "+ plus operator", "- subtract operator", "* multiply operator", "/ divide operator", "\ Backslash"})
        Me.chkKeys.Location = New System.Drawing.Point(25, 235)
        Me.chkKeys.Name = "chkKeys"
        Me.chkKeys.Size = New System.Drawing.Size(368, 147)
        Me.chkKeys.TabIndex = 6
        Me.chkKeys.Visible = False
        '
        'chkEnableInComments
        '
        Me.chkEnableInComments.AutoSize = True
        Me.chkEnableInComments.Checked = True
        Me.chkEnableInComments.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEnableInComments.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnableInComments.Location = New System.Drawing.Point(28, 389)
        Me.chkEnableInComments.Name = "chkEnableInComments"
        Me.chkEnableInComments.Size = New System.Drawing.Size(168, 17)
        Me.chkEnableInComments.TabIndex = 7
        Me.chkEnableInComments.Text = "Enable AutoText in co&mments"
        Me.chkEnableInComments.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkEnableInComments.Visible = False
        '
        'chkSpace
        '
        Me.chkSpace.AutoSize = True
        Me.chkSpace.Checked = True
        Me.chkSpace.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSpace.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSpace.Location = New System.Drawing.Point(25, 143)
        Me.chkSpace.Name = "chkSpace"
        Me.chkSpace.Size = New System.Drawing.Size(185, 17)
        Me.chkSpace.TabIndex = 1
        Me.chkSpace.Text = "Enable &SPACE as trigger key with"
        Me.chkSpace.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkSpace.Visible = False
        '
        'cmbSpace
        '
        Me.cmbSpace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSpace.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSpace.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmbSpace.Items.AddRange(New Object() {"No Modifier", "Ctrl", "Shift"})
        Me.cmbSpace.Location = New System.Drawing.Point(211, 139)
        Me.cmbSpace.Name = "cmbSpace"
        Me.cmbSpace.Size = New System.Drawing.Size(181, 21)
        Me.cmbSpace.TabIndex = 2
        Me.cmbSpace.Visible = False
        '
        'chkEnter
        '
        Me.chkEnter.AutoSize = True
        Me.chkEnter.Checked = True
        Me.chkEnter.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEnter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnter.Location = New System.Drawing.Point(25, 171)
        Me.chkEnter.Name = "chkEnter"
        Me.chkEnter.Size = New System.Drawing.Size(185, 17)
        Me.chkEnter.TabIndex = 3
        Me.chkEnter.Text = "Enable E&NTER as trigger key with"
        Me.chkEnter.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.chkEnter.Visible = False
        '
        'cmbEnter
        '
        Me.cmbEnter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEnter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbEnter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmbEnter.Items.AddRange(New Object() {"No Modifier", "Ctrl", "Shift"})
        Me.cmbEnter.Location = New System.Drawing.Point(211, 167)
        Me.cmbEnter.Name = "cmbEnter"
        Me.cmbEnter.Size = New System.Drawing.Size(181, 21)
        Me.cmbEnter.TabIndex = 4
        Me.cmbEnter.Visible = False
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(43, 54)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(186, 17)
        Me.RadioButton1.TabIndex = 8
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "The <Shift>+<Tab> combination"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(43, 76)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(234, 17)
        Me.RadioButton2.TabIndex = 9
        Me.RadioButton2.Text = "The '..' (two consecutive periods) sequence"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'lblLabel2
        '
        Me.lblLabel2.AutoSize = True
        Me.lblLabel2.Location = New System.Drawing.Point(29, 35)
        Me.lblLabel2.Name = "lblLabel2"
        Me.lblLabel2.Size = New System.Drawing.Size(352, 13)
        Me.lblLabel2.TabIndex = 10
        Me.lblLabel2.Text = "Key combination/sequence to be used as AutoText replacement trigger:"
        '
        'ctlPane_CodingTools_AutoText
        '
        Me.Controls.Add(Me.lblLabel2)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.cmbEnter)
        Me.Controls.Add(Me.chkEnter)
        Me.Controls.Add(Me.cmbSpace)
        Me.Controls.Add(Me.chkSpace)
        Me.Controls.Add(Me.chkEnableInComments)
        Me.Controls.Add(Me.chkKeys)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkAutoText)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CodingTools_AutoText"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkAutoText As System.Windows.Forms.CheckBox
    Friend WithEvents chkKeys As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkEnableInComments As System.Windows.Forms.CheckBox
    Friend WithEvents chkSpace As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSpace As System.Windows.Forms.ComboBox
    Friend WithEvents chkEnter As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label
    Friend WithEvents cmbEnter As System.Windows.Forms.ComboBox


End Class
