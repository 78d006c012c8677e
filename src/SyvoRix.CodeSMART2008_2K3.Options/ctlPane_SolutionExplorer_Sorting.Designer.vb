Partial Class ctlPane_SolutionExplorer_Sorting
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
        Me.radSortAlpha = New System.Windows.Forms.RadioButton
        Me.radSortIgnore = New System.Windows.Forms.RadioButton
        Me.chkGroupByType = New System.Windows.Forms.CheckBox
        Me.chkGroupPublic = New System.Windows.Forms.CheckBox
        Me.chkLeaveEnums = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'radSortAlpha
        '
        Me.radSortAlpha.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radSortAlpha.Location = New System.Drawing.Point(12, 9)
        Me.radSortAlpha.Name = "radSortAlpha"
        Me.radSortAlpha.Size = New System.Drawing.Size(184, 19)
        Me.radSortAlpha.TabIndex = 0
        Me.radSortAlpha.Text = "Sort nodes &alphabetically"
        '
        'radSortIgnore
        '
        Me.radSortIgnore.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radSortIgnore.Location = New System.Drawing.Point(12, 112)
        Me.radSortIgnore.Name = "radSortIgnore"
        Me.radSortIgnore.Size = New System.Drawing.Size(184, 19)
        Me.radSortIgnore.TabIndex = 4
        Me.radSortIgnore.Text = "Sort them &exactly as in code"
        '
        'chkGroupByType
        '
        Me.chkGroupByType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkGroupByType.Location = New System.Drawing.Point(20, 33)
        Me.chkGroupByType.Name = "chkGroupByType"
        Me.chkGroupByType.Size = New System.Drawing.Size(210, 19)
        Me.chkGroupByType.TabIndex = 1
        Me.chkGroupByType.Text = "Group nodes by code element &type"
        '
        'chkGroupPublic
        '
        Me.chkGroupPublic.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkGroupPublic.Location = New System.Drawing.Point(20, 57)
        Me.chkGroupPublic.Name = "chkGroupPublic"
        Me.chkGroupPublic.Size = New System.Drawing.Size(288, 19)
        Me.chkGroupPublic.TabIndex = 2
        Me.chkGroupPublic.Text = "Place public and internal/friend nodes &first"
        '
        'chkLeaveEnums
        '
        Me.chkLeaveEnums.Location = New System.Drawing.Point(20, 82)
        Me.chkLeaveEnums.Name = "chkLeaveEnums"
        Me.chkLeaveEnums.Size = New System.Drawing.Size(371, 19)
        Me.chkLeaveEnums.TabIndex = 3
        Me.chkLeaveEnums.Text = "Leave enums, &structs and maps sorted exactly as in code"
        '
        'ctlPane_SolutionExplorer_Sorting
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkLeaveEnums, Me.chkGroupPublic, Me.chkGroupByType, Me.radSortIgnore, Me.radSortAlpha})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_SolutionExplorer_Sorting"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents chkLeaveEnums As System.Windows.Forms.CheckBox
    Friend WithEvents chkGroupPublic As System.Windows.Forms.CheckBox
    Friend WithEvents chkGroupByType As System.Windows.Forms.CheckBox
    Friend WithEvents radSortIgnore As System.Windows.Forms.RadioButton
    Friend WithEvents radSortAlpha As System.Windows.Forms.RadioButton
End Class
