<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_TFS_Lockup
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
        Me.chkEnableTFS = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkEnableTFS
        '
        Me.chkEnableTFS.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkEnableTFS.Location = New System.Drawing.Point(12, 8)
        Me.chkEnableTFS.Name = "chkEnableTFS"
        Me.chkEnableTFS.Size = New System.Drawing.Size(407, 30)
        Me.chkEnableTFS.TabIndex = 0
        Me.chkEnableTFS.Text = "&Enable the CodeSMART feature that prevents Team Foundation Server SCC operation " & _
            "lockups."
        Me.chkEnableTFS.UseVisualStyleBackColor = True
        '
        'ctlPane_TFS_Lockup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkEnableTFS)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_TFS_Lockup"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkEnableTFS As System.Windows.Forms.CheckBox
End Class
