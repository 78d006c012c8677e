<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_SolutionExplorer_Filter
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
        Me.chkDoNot = New System.Windows.Forms.CheckBox
        Me.lblDisplayStyle = New System.Windows.Forms.Label
        Me.cmbComboBox1 = New System.Windows.Forms.ComboBox
        Me.chkShowVarsConstsAndEnumItems = New System.Windows.Forms.CheckBox
        Me.chkShowAPI = New System.Windows.Forms.CheckBox
        Me.chkShowRegionNodes = New System.Windows.Forms.CheckBox
        Me.chkOnlyIfCodeFlow = New System.Windows.Forms.CheckBox
        Me.chkShowCodeFlowNodes = New System.Windows.Forms.CheckBox
        Me.chkOnlyIfBookmarks = New System.Windows.Forms.CheckBox
        Me.chkShowBookmarkNodes = New System.Windows.Forms.CheckBox
        Me.chkDerivedTypes = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkDoNot
        '
        Me.chkDoNot.AutoSize = True
        Me.chkDoNot.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkDoNot.Location = New System.Drawing.Point(12, 9)
        Me.chkDoNot.Name = "chkDoNot"
        Me.chkDoNot.Size = New System.Drawing.Size(369, 17)
        Me.chkDoNot.TabIndex = 0
        Me.chkDoNot.Text = "&No namespace nodes, but include namespace information in type nodes"
        Me.chkDoNot.UseVisualStyleBackColor = True
        '
        'lblDisplayStyle
        '
        Me.lblDisplayStyle.AutoSize = True
        Me.lblDisplayStyle.Location = New System.Drawing.Point(29, 31)
        Me.lblDisplayStyle.Name = "lblDisplayStyle"
        Me.lblDisplayStyle.Size = New System.Drawing.Size(71, 13)
        Me.lblDisplayStyle.TabIndex = 1
        Me.lblDisplayStyle.Text = "Display &style:"
        '
        'cmbComboBox1
        '
        Me.cmbComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComboBox1.FormattingEnabled = True
        Me.cmbComboBox1.Items.AddRange(New Object() {"Type [Namespace]", "Namespace.Type"})
        Me.cmbComboBox1.Location = New System.Drawing.Point(106, 28)
        Me.cmbComboBox1.Name = "cmbComboBox1"
        Me.cmbComboBox1.Size = New System.Drawing.Size(151, 21)
        Me.cmbComboBox1.TabIndex = 2
        '
        'chkShowVarsConstsAndEnumItems
        '
        Me.chkShowVarsConstsAndEnumItems.AutoSize = True
        Me.chkShowVarsConstsAndEnumItems.Location = New System.Drawing.Point(12, 58)
        Me.chkShowVarsConstsAndEnumItems.Name = "chkShowVarsConstsAndEnumItems"
        Me.chkShowVarsConstsAndEnumItems.Size = New System.Drawing.Size(295, 17)
        Me.chkShowVarsConstsAndEnumItems.TabIndex = 3
        Me.chkShowVarsConstsAndEnumItems.Text = "Show &variables, constants, C++ macros, typedefs, etc."
        Me.chkShowVarsConstsAndEnumItems.UseVisualStyleBackColor = True
        '
        'chkShowAPI
        '
        Me.chkShowAPI.AutoSize = True
        Me.chkShowAPI.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowAPI.Location = New System.Drawing.Point(12, 84)
        Me.chkShowAPI.Name = "chkShowAPI"
        Me.chkShowAPI.Size = New System.Drawing.Size(133, 17)
        Me.chkShowAPI.TabIndex = 17
        Me.chkShowAPI.Text = "Show &API declarations"
        Me.chkShowAPI.UseVisualStyleBackColor = False
        '
        'chkShowRegionNodes
        '
        Me.chkShowRegionNodes.AutoSize = True
        Me.chkShowRegionNodes.Location = New System.Drawing.Point(12, 111)
        Me.chkShowRegionNodes.Name = "chkShowRegionNodes"
        Me.chkShowRegionNodes.Size = New System.Drawing.Size(161, 17)
        Me.chkShowRegionNodes.TabIndex = 18
        Me.chkShowRegionNodes.Text = "S&how region directive nodes"
        Me.chkShowRegionNodes.UseVisualStyleBackColor = True
        '
        'chkOnlyIfCodeFlow
        '
        Me.chkOnlyIfCodeFlow.AutoSize = True
        Me.chkOnlyIfCodeFlow.Location = New System.Drawing.Point(32, 161)
        Me.chkOnlyIfCodeFlow.Name = "chkOnlyIfCodeFlow"
        Me.chkOnlyIfCodeFlow.Size = New System.Drawing.Size(213, 17)
        Me.chkOnlyIfCodeFlow.TabIndex = 20
        Me.chkOnlyIfCodeFlow.Text = "&Only if the member has parseable code"
        Me.chkOnlyIfCodeFlow.UseVisualStyleBackColor = True
        '
        'chkShowCodeFlowNodes
        '
        Me.chkShowCodeFlowNodes.AutoSize = True
        Me.chkShowCodeFlowNodes.Location = New System.Drawing.Point(12, 138)
        Me.chkShowCodeFlowNodes.Name = "chkShowCodeFlowNodes"
        Me.chkShowCodeFlowNodes.Size = New System.Drawing.Size(266, 17)
        Me.chkShowCodeFlowNodes.TabIndex = 19
        Me.chkShowCodeFlowNodes.Text = "Show the 'Code &Flow' node for each member node"
        Me.chkShowCodeFlowNodes.UseVisualStyleBackColor = True
        '
        'chkOnlyIfBookmarks
        '
        Me.chkOnlyIfBookmarks.AutoSize = True
        Me.chkOnlyIfBookmarks.Location = New System.Drawing.Point(32, 210)
        Me.chkOnlyIfBookmarks.Name = "chkOnlyIfBookmarks"
        Me.chkOnlyIfBookmarks.Size = New System.Drawing.Size(260, 17)
        Me.chkOnlyIfBookmarks.TabIndex = 22
        Me.chkOnlyIfBookmarks.Text = "O&nly if the member contains bookmark comments"
        Me.chkOnlyIfBookmarks.UseVisualStyleBackColor = True
        '
        'chkShowBookmarkNodes
        '
        Me.chkShowBookmarkNodes.AutoSize = True
        Me.chkShowBookmarkNodes.Location = New System.Drawing.Point(12, 187)
        Me.chkShowBookmarkNodes.Name = "chkShowBookmarkNodes"
        Me.chkShowBookmarkNodes.Size = New System.Drawing.Size(267, 17)
        Me.chkShowBookmarkNodes.TabIndex = 21
        Me.chkShowBookmarkNodes.Text = "Show the '&Bookmarks' node for each member node"
        Me.chkShowBookmarkNodes.UseVisualStyleBackColor = True
        '
        'chkDerivedTypes
        '
        Me.chkDerivedTypes.AutoSize = True
        Me.chkDerivedTypes.Location = New System.Drawing.Point(12, 236)
        Me.chkDerivedTypes.Name = "chkDerivedTypes"
        Me.chkDerivedTypes.Size = New System.Drawing.Size(270, 17)
        Me.chkDerivedTypes.TabIndex = 23
        Me.chkDerivedTypes.Text = "Show the 'Derived &Types' node for each class node"
        Me.chkDerivedTypes.UseVisualStyleBackColor = True
        '
        'ctlPane_SolutionExplorer_Filter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkDerivedTypes)
        Me.Controls.Add(Me.chkOnlyIfBookmarks)
        Me.Controls.Add(Me.chkShowBookmarkNodes)
        Me.Controls.Add(Me.chkOnlyIfCodeFlow)
        Me.Controls.Add(Me.chkShowCodeFlowNodes)
        Me.Controls.Add(Me.chkShowRegionNodes)
        Me.Controls.Add(Me.chkShowAPI)
        Me.Controls.Add(Me.chkShowVarsConstsAndEnumItems)
        Me.Controls.Add(Me.cmbComboBox1)
        Me.Controls.Add(Me.lblDisplayStyle)
        Me.Controls.Add(Me.chkDoNot)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_SolutionExplorer_Filter"
        Me.Size = New System.Drawing.Size(428, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkDoNot As System.Windows.Forms.CheckBox
    Friend WithEvents lblDisplayStyle As System.Windows.Forms.Label
    Friend WithEvents cmbComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents chkShowVarsConstsAndEnumItems As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowAPI As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowRegionNodes As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnlyIfCodeFlow As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowCodeFlowNodes As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnlyIfBookmarks As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowBookmarkNodes As System.Windows.Forms.CheckBox
    Friend WithEvents chkDerivedTypes As System.Windows.Forms.CheckBox

End Class
