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
  Friend WithEvents chkAutoBrackets As System.Windows.Forms.CheckBox

  Friend WithEvents chkRound As System.Windows.Forms.CheckBox

  Friend WithEvents chkSquare As System.Windows.Forms.CheckBox

  Friend WithEvents chkCurly As System.Windows.Forms.CheckBox

  Friend WithEvents chkQuote As System.Windows.Forms.CheckBox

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
    Me.chkAutoBrackets.AutoSize = True
    Me.chkAutoBrackets.Checked = True
    Me.chkAutoBrackets.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkAutoBrackets.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkAutoBrackets.Location = New System.Drawing.Point(12, 9)
    Me.chkAutoBrackets.Name = "chkAutoBrackets"
    Me.chkAutoBrackets.Size = New System.Drawing.Size(283, 17)
    Me.chkAutoBrackets.TabIndex = 1
    Me.chkAutoBrackets.Text = "CodeSMART should &automatically insert the following:"
    Me.chkAutoBrackets.TextAlign = System.Drawing.ContentAlignment.BottomLeft
    '
    'chkRound
    '
    Me.chkRound.AutoSize = True
    Me.chkRound.Checked = True
    Me.chkRound.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkRound.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkRound.Location = New System.Drawing.Point(28, 36)
    Me.chkRound.Name = "chkRound"
    Me.chkRound.Size = New System.Drawing.Size(372, 17)
    Me.chkRound.TabIndex = 2
    Me.chkRound.Text = ") - the closing bracket when inserting a &round bracket opening character"
    Me.chkRound.TextAlign = System.Drawing.ContentAlignment.BottomLeft
    '
    'chkSquare
    '
    Me.chkSquare.AutoSize = True
    Me.chkSquare.Checked = True
    Me.chkSquare.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkSquare.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkSquare.Location = New System.Drawing.Point(28, 64)
    Me.chkSquare.Name = "chkSquare"
    Me.chkSquare.Size = New System.Drawing.Size(377, 17)
    Me.chkSquare.TabIndex = 3
    Me.chkSquare.Text = "] - the closing bracket when inserting a &square bracket opening character"
    Me.chkSquare.TextAlign = System.Drawing.ContentAlignment.BottomLeft
    '
    'chkCurly
    '
    Me.chkCurly.AutoSize = True
    Me.chkCurly.Checked = True
    Me.chkCurly.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkCurly.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkCurly.Location = New System.Drawing.Point(28, 92)
    Me.chkCurly.Name = "chkCurly"
    Me.chkCurly.Size = New System.Drawing.Size(368, 17)
    Me.chkCurly.TabIndex = 4
    Me.chkCurly.Text = "} - the closing bracket when inserting a &curly bracket opening character"
    Me.chkCurly.TextAlign = System.Drawing.ContentAlignment.BottomLeft
    '
    'chkQuote
    '
    Me.chkQuote.AutoSize = True
    Me.chkQuote.Checked = True
    Me.chkQuote.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkQuote.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkQuote.Location = New System.Drawing.Point(28, 120)
    Me.chkQuote.Name = "chkQuote"
    Me.chkQuote.Size = New System.Drawing.Size(395, 17)
    Me.chkQuote.TabIndex = 5
    Me.chkQuote.Text = """ - the closing double quote when inserting a &double quote opening character"
    Me.chkQuote.TextAlign = System.Drawing.ContentAlignment.BottomLeft
    '
    'ctlPane_CodingTools_AutoBrackets
    '
    Me.Controls.Add(Me.chkQuote)
    Me.Controls.Add(Me.chkCurly)
    Me.Controls.Add(Me.chkSquare)
    Me.Controls.Add(Me.chkRound)
    Me.Controls.Add(Me.chkAutoBrackets)
    Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Name = "ctlPane_CodingTools_AutoBrackets"
    Me.Size = New System.Drawing.Size(422, 409)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

End Class
