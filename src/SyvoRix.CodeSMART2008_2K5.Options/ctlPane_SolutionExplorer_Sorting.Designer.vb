<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_SolutionExplorer_Sorting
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

    Friend WithEvents radSortAlpha As System.Windows.Forms.RadioButton
    Friend WithEvents radSortIgnore As System.Windows.Forms.RadioButton
    Friend WithEvents chkGroupByType As System.Windows.Forms.CheckBox
    Friend WithEvents chkLeaveEnums As System.Windows.Forms.CheckBox
    Friend WithEvents chkAspx As System.Windows.Forms.CheckBox
    Friend WithEvents chkGroupPublic As System.Windows.Forms.CheckBox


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
        Me.chkAspx = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'radSortAlpha
        '
        Me.radSortAlpha.AutoSize = True
        Me.radSortAlpha.Location = New System.Drawing.Point(12, 9)
        Me.radSortAlpha.Name = "radSortAlpha"
        Me.radSortAlpha.Size = New System.Drawing.Size(145, 17)
        Me.radSortAlpha.TabIndex = 0
        Me.radSortAlpha.Text = "Sort nodes &alphabetically"
        '
        'radSortIgnore
        '
        Me.radSortIgnore.AutoSize = True
        Me.radSortIgnore.Location = New System.Drawing.Point(12, 107)
        Me.radSortIgnore.Name = "radSortIgnore"
        Me.radSortIgnore.Size = New System.Drawing.Size(166, 17)
        Me.radSortIgnore.TabIndex = 4
        Me.radSortIgnore.Text = "Sort nodes &exactly as in code"
        '
        'chkGroupByType
        '
        Me.chkGroupByType.AutoSize = True
        Me.chkGroupByType.Location = New System.Drawing.Point(27, 33)
        Me.chkGroupByType.Name = "chkGroupByType"
        Me.chkGroupByType.Size = New System.Drawing.Size(194, 17)
        Me.chkGroupByType.TabIndex = 1
        Me.chkGroupByType.Text = "Group nodes by code element &type"
        '
        'chkGroupPublic
        '
        Me.chkGroupPublic.AutoSize = True
        Me.chkGroupPublic.Location = New System.Drawing.Point(27, 57)
        Me.chkGroupPublic.Name = "chkGroupPublic"
        Me.chkGroupPublic.Size = New System.Drawing.Size(227, 17)
        Me.chkGroupPublic.TabIndex = 2
        Me.chkGroupPublic.Text = "Place public and internal/friend nodes &first"
        '
        'chkLeaveEnums
        '
        Me.chkLeaveEnums.AutoSize = True
        Me.chkLeaveEnums.Location = New System.Drawing.Point(27, 81)
        Me.chkLeaveEnums.Name = "chkLeaveEnums"
        Me.chkLeaveEnums.Size = New System.Drawing.Size(301, 17)
        Me.chkLeaveEnums.TabIndex = 3
        Me.chkLeaveEnums.Text = "Leave enums, &structs and maps sorted exactly as in code"
        Me.chkLeaveEnums.UseVisualStyleBackColor = True
        '
        'chkAspx
        '
        Me.chkAspx.AutoSize = True
        Me.chkAspx.Location = New System.Drawing.Point(12, 144)
        Me.chkAspx.Name = "chkAspx"
        Me.chkAspx.Size = New System.Drawing.Size(311, 17)
        Me.chkAspx.TabIndex = 5
        Me.chkAspx.Text = "&Place 'aspx' code behind file in front of generated code files"
        Me.chkAspx.UseVisualStyleBackColor = True
        '
        'ctlPane_SolutionExplorer_Sorting
        '
        Me.Controls.Add(Me.chkAspx)
        Me.Controls.Add(Me.chkLeaveEnums)
        Me.Controls.Add(Me.chkGroupPublic)
        Me.Controls.Add(Me.chkGroupByType)
        Me.Controls.Add(Me.radSortIgnore)
        Me.Controls.Add(Me.radSortAlpha)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_SolutionExplorer_Sorting"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
