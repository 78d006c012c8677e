<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_Interface_ToolWindowRestore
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
        Me.clbCheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.lblSelectUnselect = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'clbCheckedListBox1
        '
        Me.clbCheckedListBox1.FormattingEnabled = True
        Me.clbCheckedListBox1.IntegralHeight = False
        Me.clbCheckedListBox1.Location = New System.Drawing.Point(12, 26)
        Me.clbCheckedListBox1.Name = "clbCheckedListBox1"
        Me.clbCheckedListBox1.Size = New System.Drawing.Size(398, 375)
        Me.clbCheckedListBox1.TabIndex = 0
        '
        'lblSelectUnselect
        '
        Me.lblSelectUnselect.AutoSize = True
        Me.lblSelectUnselect.Location = New System.Drawing.Point(12, 9)
        Me.lblSelectUnselect.Name = "lblSelectUnselect"
        Me.lblSelectUnselect.Size = New System.Drawing.Size(363, 13)
        Me.lblSelectUnselect.TabIndex = 1
        Me.lblSelectUnselect.Text = "Check all the CodeSMART toolwindows whose visibility should be restored:"
        '
        'ctlPane_Interface_ToolWindowRestore
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblSelectUnselect)
        Me.Controls.Add(Me.clbCheckedListBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Interface_ToolWindowRestore"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents clbCheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblSelectUnselect As System.Windows.Forms.Label

End Class
