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
        Me.chkShowVarsConstsAndEnumItems = New System.Windows.Forms.CheckBox()
        Me.chkShowRegionNodes = New System.Windows.Forms.CheckBox()
        Me.chkShowBookmarkNodes = New System.Windows.Forms.CheckBox()
        Me.chkShowCodeFlowNodes = New System.Windows.Forms.CheckBox()
        Me.chkShowAPI = New System.Windows.Forms.CheckBox()
        Me.chkDoNot = New System.Windows.Forms.CheckBox()
        Me.lblDisplayStyle = New System.Windows.Forms.Label()
        Me.cmbNamespaceStyle = New System.Windows.Forms.ComboBox()
        Me.chkShowThe = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkShowVarsConstsAndEnumItems
        '
        Me.chkShowVarsConstsAndEnumItems.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkShowVarsConstsAndEnumItems.Location = New System.Drawing.Point(12, 56)
        Me.chkShowVarsConstsAndEnumItems.Name = "chkShowVarsConstsAndEnumItems"
        Me.chkShowVarsConstsAndEnumItems.Size = New System.Drawing.Size(367, 17)
        Me.chkShowVarsConstsAndEnumItems.TabIndex = 3
        Me.chkShowVarsConstsAndEnumItems.Text = "Show &variables, constants, C++ macros, typedefs, etc."
        '
        'chkShowRegionNodes
        '
        Me.chkShowRegionNodes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkShowRegionNodes.Location = New System.Drawing.Point(12, 111)
        Me.chkShowRegionNodes.Name = "chkShowRegionNodes"
        Me.chkShowRegionNodes.Size = New System.Drawing.Size(276, 17)
        Me.chkShowRegionNodes.TabIndex = 5
        Me.chkShowRegionNodes.Text = "Show region directive nodes"
        '
        'chkShowBookmarkNodes
        '
        Me.chkShowBookmarkNodes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkShowBookmarkNodes.Location = New System.Drawing.Point(12, 164)
        Me.chkShowBookmarkNodes.Name = "chkShowBookmarkNodes"
        Me.chkShowBookmarkNodes.Size = New System.Drawing.Size(388, 17)
        Me.chkShowBookmarkNodes.TabIndex = 7
        Me.chkShowBookmarkNodes.Text = "Show the '&Bookmarks' node for each member node"
        '
        'chkShowCodeFlowNodes
        '
        Me.chkShowCodeFlowNodes.Enabled = False
        Me.chkShowCodeFlowNodes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkShowCodeFlowNodes.Location = New System.Drawing.Point(12, 138)
        Me.chkShowCodeFlowNodes.Name = "chkShowCodeFlowNodes"
        Me.chkShowCodeFlowNodes.Size = New System.Drawing.Size(276, 17)
        Me.chkShowCodeFlowNodes.TabIndex = 6
        Me.chkShowCodeFlowNodes.Text = "Show the 'Code &Flow' node for each member node"
        '
        'chkShowAPI
        '
        Me.chkShowAPI.BackColor = System.Drawing.SystemColors.Control
        Me.chkShowAPI.Location = New System.Drawing.Point(12, 84)
        Me.chkShowAPI.Name = "chkShowAPI"
        Me.chkShowAPI.Size = New System.Drawing.Size(168, 16)
        Me.chkShowAPI.TabIndex = 4
        Me.chkShowAPI.Text = "Show &API declarations"
        '
        'chkDoNot
        '
        Me.chkDoNot.Location = New System.Drawing.Point(12, 9)
        Me.chkDoNot.Name = "chkDoNot"
        Me.chkDoNot.Size = New System.Drawing.Size(464, 24)
        Me.chkDoNot.TabIndex = 0
        Me.chkDoNot.Text = "Do not mount namespace nodes, but include namespace information in type nodes"
        '
        'lblDisplayStyle
        '
        Me.lblDisplayStyle.Location = New System.Drawing.Point(28, 34)
        Me.lblDisplayStyle.Name = "lblDisplayStyle"
        Me.lblDisplayStyle.Size = New System.Drawing.Size(72, 16)
        Me.lblDisplayStyle.TabIndex = 1
        Me.lblDisplayStyle.Text = "Display style:"
        '
        'cmbNamespaceStyle
        '
        Me.cmbNamespaceStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNamespaceStyle.Items.AddRange(New Object() {"Type [Namespace]", "Namespace.Type"})
        Me.cmbNamespaceStyle.Location = New System.Drawing.Point(106, 31)
        Me.cmbNamespaceStyle.Name = "cmbNamespaceStyle"
        Me.cmbNamespaceStyle.TabIndex = 2
        '
        'chkShowThe
        '
        Me.chkShowThe.Location = New System.Drawing.Point(12, 187)
        Me.chkShowThe.Name = "chkShowThe"
        Me.chkShowThe.Size = New System.Drawing.Size(384, 24)
        Me.chkShowThe.TabIndex = 8
        Me.chkShowThe.Text = "Show the 'Derived Types' node for each class node"
        '
        'ctlPane_SolutionExplorer_Filter
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkShowThe, Me.cmbNamespaceStyle, Me.lblDisplayStyle, Me.chkDoNot, Me.chkShowAPI, Me.chkShowBookmarkNodes, Me.chkShowCodeFlowNodes, Me.chkShowRegionNodes, Me.chkShowVarsConstsAndEnumItems})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_SolutionExplorer_Filter"
        Me.Size = New System.Drawing.Size(456, 348)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkDoNot As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowThe As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowVarsConstsAndEnumItems As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowRegionNodes As System.Windows.Forms.CheckBox
    Friend WithEvents cmbNamespaceStyle As System.Windows.Forms.ComboBox
    Friend WithEvents chkShowBookmarkNodes As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowCodeFlowNodes As System.Windows.Forms.CheckBox
    Friend WithEvents lblDisplayStyle As System.Windows.Forms.Label
    Friend WithEvents chkShowAPI As System.Windows.Forms.CheckBox

End Class
