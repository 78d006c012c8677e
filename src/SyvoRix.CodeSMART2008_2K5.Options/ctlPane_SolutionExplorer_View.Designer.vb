<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_SolutionExplorer_View
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ctlPane_SolutionExplorer_View))
        Me.lblCLass = New System.Windows.Forms.Label()
        Me.lblFunction = New System.Windows.Forms.Label()
        Me.lblProperty = New System.Windows.Forms.Label()
        Me.lblVariable = New System.Windows.Forms.Label()
        Me.cmbClass = New System.Windows.Forms.ComboBox()
        Me.cmbFunction = New System.Windows.Forms.ComboBox()
        Me.cmbProperty = New System.Windows.Forms.ComboBox()
        Me.cmbVariable = New System.Windows.Forms.ComboBox()
        Me.tvwTreeView1 = New System.Windows.Forms.TreeView()
        Me.imgImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ctlShape1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlShape()
        Me.SuspendLayout()
        '
        'lblCLass
        '
        Me.lblCLass.AutoSize = True
        Me.lblCLass.Location = New System.Drawing.Point(12, 13)
        Me.lblCLass.Name = "lblCLass"
        Me.lblCLass.Size = New System.Drawing.Size(34, 14)
        Me.lblCLass.TabIndex = 0
        Me.lblCLass.Text = "C&lass:"
        '
        'lblFunction
        '
        Me.lblFunction.AutoSize = True
        Me.lblFunction.Location = New System.Drawing.Point(12, 41)
        Me.lblFunction.Name = "lblFunction"
        Me.lblFunction.Size = New System.Drawing.Size(51, 14)
        Me.lblFunction.TabIndex = 2
        Me.lblFunction.Text = "&Function:"
        '
        'lblProperty
        '
        Me.lblProperty.AutoSize = True
        Me.lblProperty.Location = New System.Drawing.Point(12, 69)
        Me.lblProperty.Name = "lblProperty"
        Me.lblProperty.Size = New System.Drawing.Size(50, 14)
        Me.lblProperty.TabIndex = 4
        Me.lblProperty.Text = "&Property:"
        '
        'lblVariable
        '
        Me.lblVariable.AutoSize = True
        Me.lblVariable.Location = New System.Drawing.Point(12, 97)
        Me.lblVariable.Name = "lblVariable"
        Me.lblVariable.Size = New System.Drawing.Size(48, 14)
        Me.lblVariable.TabIndex = 6
        Me.lblVariable.Text = "&Variable:"
        '
        'cmbClass
        '
        Me.cmbClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClass.Location = New System.Drawing.Point(68, 9)
        Me.cmbClass.Name = "cmbClass"
        Me.cmbClass.Size = New System.Drawing.Size(344, 21)
        Me.cmbClass.TabIndex = 1
        '
        'cmbFunction
        '
        Me.cmbFunction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFunction.Location = New System.Drawing.Point(68, 38)
        Me.cmbFunction.Name = "cmbFunction"
        Me.cmbFunction.Size = New System.Drawing.Size(344, 21)
        Me.cmbFunction.TabIndex = 3
        '
        'cmbProperty
        '
        Me.cmbProperty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProperty.Location = New System.Drawing.Point(68, 66)
        Me.cmbProperty.Name = "cmbProperty"
        Me.cmbProperty.Size = New System.Drawing.Size(344, 21)
        Me.cmbProperty.TabIndex = 5
        '
        'cmbVariable
        '
        Me.cmbVariable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVariable.Location = New System.Drawing.Point(68, 94)
        Me.cmbVariable.Name = "cmbVariable"
        Me.cmbVariable.Size = New System.Drawing.Size(344, 21)
        Me.cmbVariable.TabIndex = 7
        '
        'tvwTreeView1
        '
        Me.tvwTreeView1.BackColor = System.Drawing.SystemColors.Window
        Me.tvwTreeView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvwTreeView1.ForeColor = System.Drawing.SystemColors.GrayText
        Me.tvwTreeView1.ImageList = Me.imgImageList1
        Me.tvwTreeView1.Location = New System.Drawing.Point(8, 124)
        Me.tvwTreeView1.Name = "tvwTreeView1"
        Me.tvwTreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Solution", 0, 0, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("ProjectVB", 1, 1, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Class", 4, 4, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Variable", 7, 7), New System.Windows.Forms.TreeNode("Property", 6, 6), New System.Windows.Forms.TreeNode("Method1", 5, 5), New System.Windows.Forms.TreeNode("Method1", 5, 5), New System.Windows.Forms.TreeNode("Method2", 5, 5), New System.Windows.Forms.TreeNode("Method3", 5, 5)})}), New System.Windows.Forms.TreeNode("ProjectCSharp", 2, 2), New System.Windows.Forms.TreeNode("ProjectCPP", 3, 3)})})
        Me.tvwTreeView1.Scrollable = False
        Me.tvwTreeView1.Size = New System.Drawing.Size(404, 275)
        Me.tvwTreeView1.TabIndex = 9
        Me.tvwTreeView1.TabStop = False
        '
        'imgImageList1
        '
        Me.imgImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imgImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgImageList1.ImageStream = CType(resources.GetObject("imgImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgImageList1.TransparentColor = System.Drawing.Color.Lime
        '
        'ctlShape1
        '
        Me.ctlShape1.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.ctlShape1.Location = New System.Drawing.Point(7, 123)
        Me.ctlShape1.Name = "ctlShape1"
        Me.ctlShape1.Size = New System.Drawing.Size(406, 277)
        Me.ctlShape1.TabIndex = 8
        Me.ctlShape1.TabStop = False
        '
        'ctlPane_SolutionExplorer_View
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.tvwTreeView1, Me.cmbVariable, Me.cmbProperty, Me.cmbFunction, Me.cmbClass, Me.lblVariable, Me.lblProperty, Me.lblFunction, Me.lblCLass, Me.ctlShape1})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_SolutionExplorer_View"
        Me.Size = New System.Drawing.Size(422, 407)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblProperty As System.Windows.Forms.Label
    Friend WithEvents ctlShape1 As SyvoRix.CodeSMART2008_2K5.Options.ctlShape
    Friend WithEvents imgImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tvwTreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents cmbVariable As System.Windows.Forms.ComboBox
    Friend WithEvents cmbProperty As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFunction As System.Windows.Forms.ComboBox
    Friend WithEvents cmbClass As System.Windows.Forms.ComboBox
    Friend WithEvents lblVariable As System.Windows.Forms.Label
    Friend WithEvents lblFunction As System.Windows.Forms.Label
    Friend WithEvents lblCLass As System.Windows.Forms.Label

End Class
