<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FCVAOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.chkEnable = New System.Windows.Forms.CheckBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.btnColors = New System.Windows.Forms.Button
        Me.chkBranchLines = New System.Windows.Forms.CheckBox
        Me.txtRight = New System.Windows.Forms.TextBox
        Me.chkShowBar = New System.Windows.Forms.CheckBox
        Me.chkEOL = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblHint = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(5, 9)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(447, 295)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.chkEnable)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(439, 269)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Availability"
        '
        'chkEnable
        '
        Me.chkEnable.BackColor = System.Drawing.SystemColors.Control
        Me.chkEnable.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnable.Location = New System.Drawing.Point(10, 10)
        Me.chkEnable.Name = "chkEnable"
        Me.chkEnable.Size = New System.Drawing.Size(290, 16)
        Me.chkEnable.TabIndex = 2
        Me.chkEnable.Text = "&Enable the Code View Assistant"
        Me.chkEnable.UseVisualStyleBackColor = False
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.btnColors)
        Me.TabPage2.Controls.Add(Me.chkBranchLines)
        Me.TabPage2.Controls.Add(Me.txtRight)
        Me.TabPage2.Controls.Add(Me.chkShowBar)
        Me.TabPage2.Controls.Add(Me.chkEOL)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(439, 269)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Features"
        '
        'btnColors
        '
        Me.btnColors.Location = New System.Drawing.Point(211, 5)
        Me.btnColors.Name = "btnColors"
        Me.btnColors.Size = New System.Drawing.Size(63, 24)
        Me.btnColors.TabIndex = 3
        Me.btnColors.Text = "&Colors..."
        Me.btnColors.UseVisualStyleBackColor = True
        '
        'chkBranchLines
        '
        Me.chkBranchLines.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkBranchLines.Location = New System.Drawing.Point(10, 59)
        Me.chkBranchLines.Name = "chkBranchLines"
        Me.chkBranchLines.Size = New System.Drawing.Size(294, 16)
        Me.chkBranchLines.TabIndex = 6
        Me.chkBranchLines.Text = "Show &branch lines"
        Me.chkBranchLines.Visible = False
        '
        'txtRight
        '
        Me.txtRight.Location = New System.Drawing.Point(229, 32)
        Me.txtRight.Name = "txtRight"
        Me.txtRight.Size = New System.Drawing.Size(30, 21)
        Me.txtRight.TabIndex = 5
        Me.txtRight.Text = "80"
        Me.txtRight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkShowBar
        '
        Me.chkShowBar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkShowBar.Location = New System.Drawing.Point(10, 34)
        Me.chkShowBar.Name = "chkShowBar"
        Me.chkShowBar.Size = New System.Drawing.Size(264, 16)
        Me.chkShowBar.TabIndex = 4
        Me.chkShowBar.Text = "Show &right hand indicator bar at column:"
        '
        'chkEOL
        '
        Me.chkEOL.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEOL.Location = New System.Drawing.Point(10, 10)
        Me.chkEOL.Name = "chkEOL"
        Me.chkEOL.Size = New System.Drawing.Size(294, 16)
        Me.chkEOL.TabIndex = 1
        Me.chkEOL.Text = "Show end-of-line statement &details "
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lblHint)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 301)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(446, 43)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'lblHint
        '
        Me.lblHint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHint.Location = New System.Drawing.Point(3, 11)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(436, 28)
        Me.lblHint.TabIndex = 8
        Me.lblHint.Text = "Select or move your mouse over a setting to see a quick explanation here."
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Location = New System.Drawing.Point(6, 349)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(66, 24)
        Me.btnHelp.TabIndex = 9
        Me.btnHelp.Text = "&Help"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(316, 349)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(66, 24)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(386, 349)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(66, 24)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'FCVAOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(456, 377)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FCVAOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Code View Assistant - Options"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkEnable As System.Windows.Forms.CheckBox
    Friend WithEvents chkBranchLines As System.Windows.Forms.CheckBox
    Friend WithEvents txtRight As System.Windows.Forms.TextBox
    Friend WithEvents chkShowBar As System.Windows.Forms.CheckBox
    Friend WithEvents chkEOL As System.Windows.Forms.CheckBox
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents btnColors As System.Windows.Forms.Button

End Class
