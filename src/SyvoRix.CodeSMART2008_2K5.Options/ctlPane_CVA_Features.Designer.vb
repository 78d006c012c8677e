<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_CVA_Features
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkEOL As System.Windows.Forms.CheckBox
    Friend WithEvents txtRight As System.Windows.Forms.TextBox
    Friend WithEvents chkBranchLines As System.Windows.Forms.CheckBox
    Friend WithEvents btnColors As System.Windows.Forms.Button
    Friend WithEvents chkShowBar As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkEOL = New System.Windows.Forms.CheckBox
        Me.chkShowBar = New System.Windows.Forms.CheckBox
        Me.txtRight = New System.Windows.Forms.TextBox
        Me.chkBranchLines = New System.Windows.Forms.CheckBox
        Me.btnColors = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'chkEOL
        '
        Me.chkEOL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEOL.Location = New System.Drawing.Point(12, 9)
        Me.chkEOL.Name = "chkEOL"
        Me.chkEOL.Size = New System.Drawing.Size(191, 18)
        Me.chkEOL.TabIndex = 0
        Me.chkEOL.Text = "Show end-of-line statement &details "
        '
        'chkShowBar
        '
        Me.chkShowBar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkShowBar.Location = New System.Drawing.Point(12, 33)
        Me.chkShowBar.Name = "chkShowBar"
        Me.chkShowBar.Size = New System.Drawing.Size(214, 18)
        Me.chkShowBar.TabIndex = 2
        Me.chkShowBar.Text = "Show right hand indicator bar at column:"
        '
        'txtRight
        '
        Me.txtRight.Location = New System.Drawing.Point(231, 31)
        Me.txtRight.Name = "txtRight"
        Me.txtRight.Size = New System.Drawing.Size(30, 21)
        Me.txtRight.TabIndex = 3
        Me.txtRight.Text = "80"
        Me.txtRight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkBranchLines
        '
        Me.chkBranchLines.AutoSize = True
        Me.chkBranchLines.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.chkBranchLines.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkBranchLines.Location = New System.Drawing.Point(12, 58)
        Me.chkBranchLines.Name = "chkBranchLines"
        Me.chkBranchLines.Size = New System.Drawing.Size(118, 18)
        Me.chkBranchLines.TabIndex = 4
        Me.chkBranchLines.Text = "Show &branch lines"
        Me.chkBranchLines.UseVisualStyleBackColor = False
        Me.chkBranchLines.Visible = False
        '
        'btnColors
        '
        Me.btnColors.Location = New System.Drawing.Point(213, 5)
        Me.btnColors.Name = "btnColors"
        Me.btnColors.Size = New System.Drawing.Size(63, 22)
        Me.btnColors.TabIndex = 1
        Me.btnColors.Text = "Colors..."
        Me.btnColors.UseVisualStyleBackColor = True
        '
        'ctlPane_CVA_Features
        '
        Me.Controls.Add(Me.btnColors)
        Me.Controls.Add(Me.chkBranchLines)
        Me.Controls.Add(Me.txtRight)
        Me.Controls.Add(Me.chkShowBar)
        Me.Controls.Add(Me.chkEOL)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CVA_Features"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
