Partial Class ctlPane_CodingTools_AutoText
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
        Me.chkAutoText = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkKeys = New System.Windows.Forms.CheckedListBox
        Me.chkEnableInComments = New System.Windows.Forms.CheckBox
        Me.chkSpace = New System.Windows.Forms.CheckBox
        Me.cmbSpace = New System.Windows.Forms.ComboBox
        Me.chkEnter = New System.Windows.Forms.CheckBox
        Me.cmbEnter = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'chkAutoText
        '
        Me.chkAutoText.Checked = True
        Me.chkAutoText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoText.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAutoText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoText.Location = New System.Drawing.Point(12, 9)
        Me.chkAutoText.Name = "chkAutoText"
        Me.chkAutoText.Size = New System.Drawing.Size(216, 16)
        Me.chkAutoText.TabIndex = 0
        Me.chkAutoText.Text = "&Enable the CodeSMART AutoText"
        Me.chkAutoText.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(28, 92)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(364, 31)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Beside SPACE and ENTER, &use the following trigger keys (numeric keypad  keys are" & _
            " not supported) :"
        '
        'chkKeys
        '
        Me.chkKeys.CheckOnClick = True
        Me.chkKeys.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkKeys.IntegralHeight = False
        Me.chkKeys.Items.AddRange(New Object() {"Up Arrow", "Down Arrow", ". - Period ", ", - Comma", "( - Open Round Bracket", ") - Close Round Bracket", "[ - Open Square Bracket", "] - Close Square Bracket", "+ plus operator", "- subtract operator", "* multiply operator", "/ divide operator", "\ Backslash"})
        Me.chkKeys.Location = New System.Drawing.Point(28, 128)
        Me.chkKeys.Name = "chkKeys"
        Me.chkKeys.Size = New System.Drawing.Size(368, 212)
        Me.chkKeys.TabIndex = 6
        '
        'chkEnableInComments
        '
        Me.chkEnableInComments.Checked = True
        Me.chkEnableInComments.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEnableInComments.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnableInComments.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnableInComments.Location = New System.Drawing.Point(28, 355)
        Me.chkEnableInComments.Name = "chkEnableInComments"
        Me.chkEnableInComments.Size = New System.Drawing.Size(216, 16)
        Me.chkEnableInComments.TabIndex = 7
        Me.chkEnableInComments.Text = "Enable AutoText in co&mments"
        Me.chkEnableInComments.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'chkSpace
        '
        Me.chkSpace.Checked = True
        Me.chkSpace.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSpace.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSpace.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSpace.Location = New System.Drawing.Point(28, 36)
        Me.chkSpace.Name = "chkSpace"
        Me.chkSpace.Size = New System.Drawing.Size(196, 16)
        Me.chkSpace.TabIndex = 1
        Me.chkSpace.Text = "Enable &SPACE as trigger key with"
        Me.chkSpace.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cmbSpace
        '
        Me.cmbSpace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSpace.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSpace.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmbSpace.Items.AddRange(New Object() {"No Modifier", "Ctrl", "Shift"})
        Me.cmbSpace.Location = New System.Drawing.Point(214, 32)
        Me.cmbSpace.Name = "cmbSpace"
        Me.cmbSpace.Size = New System.Drawing.Size(181, 21)
        Me.cmbSpace.TabIndex = 2
        '
        'chkEnter
        '
        Me.chkEnter.Checked = True
        Me.chkEnter.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEnter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnter.Location = New System.Drawing.Point(28, 64)
        Me.chkEnter.Name = "chkEnter"
        Me.chkEnter.Size = New System.Drawing.Size(200, 16)
        Me.chkEnter.TabIndex = 3
        Me.chkEnter.Text = "Enable E&NTER as trigger key with"
        Me.chkEnter.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'cmbEnter
        '
        Me.cmbEnter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEnter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbEnter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmbEnter.Items.AddRange(New Object() {"No Modifier", "Ctrl", "Shift"})
        Me.cmbEnter.Location = New System.Drawing.Point(214, 60)
        Me.cmbEnter.Name = "cmbEnter"
        Me.cmbEnter.Size = New System.Drawing.Size(181, 21)
        Me.cmbEnter.TabIndex = 4
        '
        'ctlPane_CodingTools_AutoText
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmbEnter, Me.chkEnter, Me.cmbSpace, Me.chkSpace, Me.chkEnableInComments, Me.chkKeys, Me.Label1, Me.chkAutoText})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CodingTools_AutoText"
        Me.Size = New System.Drawing.Size(422, 407)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbEnter As System.Windows.Forms.ComboBox
    Friend WithEvents chkAutoText As System.Windows.Forms.CheckBox
    Friend WithEvents chkKeys As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkEnableInComments As System.Windows.Forms.CheckBox
    Friend WithEvents chkSpace As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSpace As System.Windows.Forms.ComboBox
    Friend WithEvents chkEnter As System.Windows.Forms.CheckBox

End Class
