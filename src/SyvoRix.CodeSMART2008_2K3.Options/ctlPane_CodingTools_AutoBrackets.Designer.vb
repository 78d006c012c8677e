<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_CodingTools_AutoBrackets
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
        Me.chkAutoBrackets = New System.Windows.Forms.CheckBox
        Me.chkRound = New System.Windows.Forms.CheckBox
        Me.chkSquare = New System.Windows.Forms.CheckBox
        Me.chkCurly = New System.Windows.Forms.CheckBox
        Me.chkQuote = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkAutoBrackets
        '
        Me.chkAutoBrackets.Checked = True
        Me.chkAutoBrackets.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoBrackets.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAutoBrackets.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAutoBrackets.Location = New System.Drawing.Point(12, 9)
        Me.chkAutoBrackets.Name = "chkAutoBrackets"
        Me.chkAutoBrackets.Size = New System.Drawing.Size(361, 16)
        Me.chkAutoBrackets.TabIndex = 1
        Me.chkAutoBrackets.Text = "CodeSMART should &automatically insert the following:"
        Me.chkAutoBrackets.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'chkRound
        '
        Me.chkRound.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRound.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRound.Location = New System.Drawing.Point(28, 36)
        Me.chkRound.Name = "chkRound"
        Me.chkRound.Size = New System.Drawing.Size(381, 15)
        Me.chkRound.TabIndex = 2
        Me.chkRound.Text = ") - the closing bracket when inserting a &round bracket opening character"
        Me.chkRound.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'chkSquare
        '
        Me.chkSquare.Checked = True
        Me.chkSquare.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSquare.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSquare.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSquare.Location = New System.Drawing.Point(28, 62)
        Me.chkSquare.Name = "chkSquare"
        Me.chkSquare.Size = New System.Drawing.Size(377, 16)
        Me.chkSquare.TabIndex = 3
        Me.chkSquare.Text = "] - the closing bracket when inserting a &square bracket opening character"
        Me.chkSquare.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'chkCurly
        '
        Me.chkCurly.Checked = True
        Me.chkCurly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCurly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkCurly.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCurly.Location = New System.Drawing.Point(28, 90)
        Me.chkCurly.Name = "chkCurly"
        Me.chkCurly.Size = New System.Drawing.Size(371, 16)
        Me.chkCurly.TabIndex = 4
        Me.chkCurly.Text = "} - the closing bracket when inserting a &curly bracket opening character"
        Me.chkCurly.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'chkQuote
        '
        Me.chkQuote.Checked = True
        Me.chkQuote.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkQuote.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkQuote.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkQuote.Location = New System.Drawing.Point(28, 118)
        Me.chkQuote.Name = "chkQuote"
        Me.chkQuote.Size = New System.Drawing.Size(390, 16)
        Me.chkQuote.TabIndex = 5
        Me.chkQuote.Text = """ - the closing double quote when inserting a &double quote opening character"
        Me.chkQuote.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ctlPane_CodingTools_AutoBrackets
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkQuote, Me.chkCurly, Me.chkSquare, Me.chkRound, Me.chkAutoBrackets})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CodingTools_AutoBrackets"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkCurly As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoBrackets As System.Windows.Forms.CheckBox
    Friend WithEvents chkSquare As System.Windows.Forms.CheckBox
    Friend WithEvents chkRound As System.Windows.Forms.CheckBox
    Friend WithEvents chkQuote As System.Windows.Forms.CheckBox

End Class
