Partial Class BuildWebComments
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents SaveTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ProjectsListBox As System.Windows.Forms.ListBox
    Friend WithEvents BuildProjectRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents BuildSolutionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SaveLabel As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents frameTitle As System.Windows.Forms.GroupBox
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents lblStatic As System.Windows.Forms.Label
    Friend WithEvents lblLabel4 As System.Windows.Forms.Label
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SaveTextBox = New System.Windows.Forms.TextBox
        Me.ProjectsListBox = New System.Windows.Forms.ListBox
        Me.BuildProjectRadioButton = New System.Windows.Forms.RadioButton
        Me.BuildSolutionRadioButton = New System.Windows.Forms.RadioButton
        Me.SaveLabel = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.frameTitle = New System.Windows.Forms.GroupBox
        Me.lblHint = New System.Windows.Forms.Label
        Me.lblStatic = New System.Windows.Forms.Label
        Me.lblExplanation = New System.Windows.Forms.Label
        Me.lblLabel4 = New System.Windows.Forms.Label
        Me.lblLabel1 = New System.Windows.Forms.Label
        Me.frameTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'SaveTextBox
        '
        Me.SaveTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveTextBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SaveTextBox.Location = New System.Drawing.Point(8, 266)
        Me.SaveTextBox.Name = "SaveTextBox"
        Me.SaveTextBox.Size = New System.Drawing.Size(419, 21)
        Me.SaveTextBox.TabIndex = 9
        '
        'ProjectsListBox
        '
        Me.ProjectsListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ProjectsListBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProjectsListBox.IntegralHeight = False
        Me.ProjectsListBox.Location = New System.Drawing.Point(28, 137)
        Me.ProjectsListBox.Name = "ProjectsListBox"
        Me.ProjectsListBox.Size = New System.Drawing.Size(428, 95)
        Me.ProjectsListBox.Sorted = True
        Me.ProjectsListBox.TabIndex = 7
        '
        'BuildProjectRadioButton
        '
        Me.BuildProjectRadioButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BuildProjectRadioButton.Location = New System.Drawing.Point(10, 115)
        Me.BuildProjectRadioButton.Name = "BuildProjectRadioButton"
        Me.BuildProjectRadioButton.Size = New System.Drawing.Size(275, 17)
        Me.BuildProjectRadioButton.TabIndex = 6
        Me.BuildProjectRadioButton.Text = "Build web pages only  for the following &projects"
        '
        'BuildSolutionRadioButton
        '
        Me.BuildSolutionRadioButton.Checked = True
        Me.BuildSolutionRadioButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BuildSolutionRadioButton.Location = New System.Drawing.Point(10, 94)
        Me.BuildSolutionRadioButton.Name = "BuildSolutionRadioButton"
        Me.BuildSolutionRadioButton.Size = New System.Drawing.Size(218, 17)
        Me.BuildSolutionRadioButton.TabIndex = 5
        Me.BuildSolutionRadioButton.TabStop = True
        Me.BuildSolutionRadioButton.Text = "Build web pages for entire &solution"
        '
        'SaveLabel
        '
        Me.SaveLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SaveLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SaveLabel.Location = New System.Drawing.Point(8, 250)
        Me.SaveLabel.Name = "SaveLabel"
        Me.SaveLabel.Size = New System.Drawing.Size(232, 13)
        Me.SaveLabel.TabIndex = 8
        Me.SaveLabel.Text = "&Output"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(394, 309)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(66, 23)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "&Cancel"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(323, 309)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(66, 23)
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = "&Begin >>"
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowse.Location = New System.Drawing.Point(434, 265)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(24, 22)
        Me.btnBrowse.TabIndex = 10
        Me.btnBrowse.Text = "..."
        '
        'frameTitle
        '
        Me.frameTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frameTitle.BackColor = System.Drawing.SystemColors.Window
        Me.frameTitle.Controls.Add(Me.lblHint)
        Me.frameTitle.Controls.Add(Me.lblStatic)
        Me.frameTitle.Controls.Add(Me.lblExplanation)
        Me.frameTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameTitle.Location = New System.Drawing.Point(-2, -8)
        Me.frameTitle.Name = "frameTitle"
        Me.frameTitle.Size = New System.Drawing.Size(518, 75)
        Me.frameTitle.TabIndex = 0
        Me.frameTitle.TabStop = False
        '
        'lblHint
        '
        Me.lblHint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHint.Location = New System.Drawing.Point(41, 42)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(421, 28)
        Me.lblHint.TabIndex = 3
        Me.lblHint.Text = "Use these options to specify whether the web pages should be built for the entire" & _
            " solution or only for some of its projects."
        '
        'lblStatic
        '
        Me.lblStatic.AutoSize = True
        Me.lblStatic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatic.Location = New System.Drawing.Point(10, 42)
        Me.lblStatic.Name = "lblStatic"
        Me.lblStatic.Size = New System.Drawing.Size(33, 13)
        Me.lblStatic.TabIndex = 2
        Me.lblStatic.Text = "Hint:"
        '
        'lblExplanation
        '
        Me.lblExplanation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblExplanation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExplanation.Location = New System.Drawing.Point(10, 13)
        Me.lblExplanation.Name = "lblExplanation"
        Me.lblExplanation.Size = New System.Drawing.Size(451, 26)
        Me.lblExplanation.TabIndex = 1
        Me.lblExplanation.Text = "Use this tool to build web pages with descriptive information (XML comments, wher" & _
            "e appropriate) on code elements from the active solution."
        '
        'lblLabel4
        '
        Me.lblLabel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLabel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLabel4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel4.Location = New System.Drawing.Point(-1, 300)
        Me.lblLabel4.Name = "lblLabel4"
        Me.lblLabel4.Size = New System.Drawing.Size(470, 2)
        Me.lblLabel4.TabIndex = 11
        '
        'lblLabel1
        '
        Me.lblLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel1.Location = New System.Drawing.Point(8, 74)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(218, 16)
        Me.lblLabel1.TabIndex = 4
        Me.lblLabel1.Text = "Operation Scope"
        '
        'BuildWebComments
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(465, 338)
        Me.Controls.Add(Me.lblLabel1)
        Me.Controls.Add(Me.lblLabel4)
        Me.Controls.Add(Me.frameTitle)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.SaveTextBox)
        Me.Controls.Add(Me.ProjectsListBox)
        Me.Controls.Add(Me.BuildProjectRadioButton)
        Me.Controls.Add(Me.BuildSolutionRadioButton)
        Me.Controls.Add(Me.SaveLabel)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BuildWebComments"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Build Comment Web Pages"
        Me.frameTitle.ResumeLayout(False)
        Me.frameTitle.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
