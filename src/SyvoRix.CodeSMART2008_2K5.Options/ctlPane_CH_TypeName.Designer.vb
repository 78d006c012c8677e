<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_CH_TypeName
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
        Me.chkEnableMethod = New System.Windows.Forms.CheckBox
        Me.chkEnableType = New System.Windows.Forms.CheckBox
        Me.chkEnableNamespace = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkEnableMethod
        '
        Me.chkEnableMethod.AutoSize = True
        Me.chkEnableMethod.Location = New System.Drawing.Point(12, 9)
        Me.chkEnableMethod.Name = "chkEnableMethod"
        Me.chkEnableMethod.Size = New System.Drawing.Size(220, 17)
        Me.chkEnableMethod.TabIndex = 20
        Me.chkEnableMethod.Text = "&Enable method name highlighting in code"
        Me.chkEnableMethod.UseVisualStyleBackColor = True
        '
        'chkEnableType
        '
        Me.chkEnableType.AutoSize = True
        Me.chkEnableType.Location = New System.Drawing.Point(12, 33)
        Me.chkEnableType.Name = "chkEnableType"
        Me.chkEnableType.Size = New System.Drawing.Size(206, 17)
        Me.chkEnableType.TabIndex = 21
        Me.chkEnableType.Text = "E&nable type name highlighting in code"
        Me.chkEnableType.UseVisualStyleBackColor = True
        '
        'chkEnableNamespace
        '
        Me.chkEnableNamespace.AutoSize = True
        Me.chkEnableNamespace.Location = New System.Drawing.Point(12, 57)
        Me.chkEnableNamespace.Name = "chkEnableNamespace"
        Me.chkEnableNamespace.Size = New System.Drawing.Size(238, 17)
        Me.chkEnableNamespace.TabIndex = 22
        Me.chkEnableNamespace.Text = "En&able namespace name highlighting in code"
        Me.chkEnableNamespace.UseVisualStyleBackColor = True
        '
        'ctlPane_CH_TypeName
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkEnableNamespace)
        Me.Controls.Add(Me.chkEnableType)
        Me.Controls.Add(Me.chkEnableMethod)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CH_TypeName"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkEnableMethod As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableType As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableNamespace As System.Windows.Forms.CheckBox

End Class
