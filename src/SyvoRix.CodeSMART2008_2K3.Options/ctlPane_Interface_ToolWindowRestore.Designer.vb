Partial Class ctlPane_Interface_ToolWindowRestore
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
        Me.lblLabel1 = New System.Windows.Forms.Label
        Me.clbCheckedListBox1 = New System.Windows.Forms.CheckedListBox
        Me.SuspendLayout()
        '
        'lblLabel1
        '
        Me.lblLabel1.Location = New System.Drawing.Point(12, 9)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(382, 16)
        Me.lblLabel1.TabIndex = 0
        Me.lblLabel1.Text = "Check all the CodeSMART toolwindows whose visibility should be restored:"
        '
        'clbCheckedListBox1
        '
        Me.clbCheckedListBox1.IntegralHeight = False
        Me.clbCheckedListBox1.Location = New System.Drawing.Point(12, 26)
        Me.clbCheckedListBox1.Name = "clbCheckedListBox1"
        Me.clbCheckedListBox1.Size = New System.Drawing.Size(392, 368)
        Me.clbCheckedListBox1.TabIndex = 1
        '
        'ctlPane_Interface_ToolWindowRestore
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.clbCheckedListBox1, Me.lblLabel1})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Interface_ToolWindowRestore"
        Me.Size = New System.Drawing.Size(422, 407)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents clbCheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label

End Class
