Partial Class ctlPane_CVA_Features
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
        Me.chkHighlight = New System.Windows.Forms.CheckBox
        Me.chkShowBar = New System.Windows.Forms.CheckBox
        Me.txtRight = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'chkHighlight
        '
        Me.chkHighlight.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkHighlight.Location = New System.Drawing.Point(12, 9)
        Me.chkHighlight.Name = "chkHighlight"
        Me.chkHighlight.Size = New System.Drawing.Size(294, 16)
        Me.chkHighlight.TabIndex = 0
        Me.chkHighlight.Text = "Highlight the &active code line"
        '
        'chkShowBar
        '
        Me.chkShowBar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkShowBar.Location = New System.Drawing.Point(12, 33)
        Me.chkShowBar.Name = "chkShowBar"
        Me.chkShowBar.Size = New System.Drawing.Size(264, 16)
        Me.chkShowBar.TabIndex = 1
        Me.chkShowBar.Text = "Show &right hand indicator bar at column:"
        '
        'txtRight
        '
        Me.txtRight.Location = New System.Drawing.Point(231, 31)
        Me.txtRight.Name = "txtRight"
        Me.txtRight.Size = New System.Drawing.Size(30, 21)
        Me.txtRight.TabIndex = 2
        Me.txtRight.Text = "80"
        Me.txtRight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ctlPane_CVA_Features
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtRight, Me.chkShowBar, Me.chkHighlight})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CVA_Features"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkHighlight As System.Windows.Forms.CheckBox
    Friend WithEvents txtRight As System.Windows.Forms.TextBox
    Friend WithEvents chkShowBar As System.Windows.Forms.CheckBox

End Class
