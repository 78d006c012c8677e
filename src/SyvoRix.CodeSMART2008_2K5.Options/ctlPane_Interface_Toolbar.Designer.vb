Partial Class ctlPane_Interface_Toolbar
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
        Me.chkEnableChangeNT = New System.Windows.Forms.CheckBox
        Me.chkEnableBulkCR = New System.Windows.Forms.CheckBox
        Me.chkEnableNSM = New System.Windows.Forms.CheckBox
        Me.chkEnableWindows = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkSaveRestore = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkEnableLN = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkEnableChangeNT
        '
        Me.chkEnableChangeNT.AutoSize = True
        Me.chkEnableChangeNT.Location = New System.Drawing.Point(31, 100)
        Me.chkEnableChangeNT.Name = "chkEnableChangeNT"
        Me.chkEnableChangeNT.Size = New System.Drawing.Size(253, 17)
        Me.chkEnableChangeNT.TabIndex = 12
        Me.chkEnableChangeNT.Text = "Show the 'Change Name and &Text' menu option"
        '
        'chkEnableBulkCR
        '
        Me.chkEnableBulkCR.AutoSize = True
        Me.chkEnableBulkCR.Location = New System.Drawing.Point(31, 124)
        Me.chkEnableBulkCR.Name = "chkEnableBulkCR"
        Me.chkEnableBulkCR.Size = New System.Drawing.Size(248, 17)
        Me.chkEnableBulkCR.TabIndex = 13
        Me.chkEnableBulkCR.Text = "Show the '&Bulk Controls Renamer' menu option"
        '
        'chkEnableNSM
        '
        Me.chkEnableNSM.AutoSize = True
        Me.chkEnableNSM.Location = New System.Drawing.Point(31, 148)
        Me.chkEnableNSM.Name = "chkEnableNSM"
        Me.chkEnableNSM.Size = New System.Drawing.Size(272, 17)
        Me.chkEnableNSM.TabIndex = 14
        Me.chkEnableNSM.Text = "Show the '&Naming Standards Manager' menu option"
        '
        'chkEnableWindows
        '
        Me.chkEnableWindows.AutoSize = True
        Me.chkEnableWindows.Location = New System.Drawing.Point(31, 172)
        Me.chkEnableWindows.Name = "chkEnableWindows"
        Me.chkEnableWindows.Size = New System.Drawing.Size(269, 17)
        Me.chkEnableWindows.TabIndex = 15
        Me.chkEnableWindows.Text = "Show the '&Windows Layouts Manager' menu option"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "General"
        '
        'chkSaveRestore
        '
        Me.chkSaveRestore.AutoSize = True
        Me.chkSaveRestore.Location = New System.Drawing.Point(31, 31)
        Me.chkSaveRestore.Name = "chkSaveRestore"
        Me.chkSaveRestore.Size = New System.Drawing.Size(330, 17)
        Me.chkSaveRestore.TabIndex = 10
        Me.chkSaveRestore.Text = "Do n&ot show the CodeSMART toolbars if the addin is not loaded"
        Me.chkSaveRestore.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Specific"
        '
        'chkEnableLN
        '
        Me.chkEnableLN.AutoSize = True
        Me.chkEnableLN.Location = New System.Drawing.Point(31, 196)
        Me.chkEnableLN.Name = "chkEnableLN"
        Me.chkEnableLN.Size = New System.Drawing.Size(284, 17)
        Me.chkEnableLN.TabIndex = 16
        Me.chkEnableLN.Text = "Show the 'Insert/Remove &Line Numbers' menu options"
        '
        'ctlPane_Interface_Toolbar
        '
        Me.Controls.Add(Me.chkEnableLN)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkSaveRestore)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkEnableWindows)
        Me.Controls.Add(Me.chkEnableNSM)
        Me.Controls.Add(Me.chkEnableBulkCR)
        Me.Controls.Add(Me.chkEnableChangeNT)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Interface_Toolbar"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkEnableChangeNT As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableBulkCR As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableNSM As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableWindows As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkSaveRestore As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkEnableLN As System.Windows.Forms.CheckBox

End Class
