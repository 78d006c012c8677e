Partial Class ctlPane_Interface_Toolbar
    Inherits System.Windows.Forms.UserControl

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Me.tmrCheck = New System.Windows.Forms.Timer(Me.components)
        Me.chkEnableChangeNT = New System.Windows.Forms.CheckBox
        Me.chkEnableBulkCR = New System.Windows.Forms.CheckBox
        Me.chkEnableNSM = New System.Windows.Forms.CheckBox
        Me.chkEnableWindows = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkSaveRestore = New System.Windows.Forms.CheckBox
        Me.chkEnableLN = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'tmrCheck
        '
        Me.tmrCheck.Enabled = True
        Me.tmrCheck.Interval = 10
        '
        'chkEnableChangeNT
        '
        Me.chkEnableChangeNT.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkEnableChangeNT.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnableChangeNT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnableChangeNT.Location = New System.Drawing.Point(31, 96)
        Me.chkEnableChangeNT.Name = "chkEnableChangeNT"
        Me.chkEnableChangeNT.Size = New System.Drawing.Size(396, 16)
        Me.chkEnableChangeNT.TabIndex = 3
        Me.chkEnableChangeNT.Text = "Show the 'Change Name and &Text' menu option"
        '
        'chkEnableBulkCR
        '
        Me.chkEnableBulkCR.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkEnableBulkCR.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnableBulkCR.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnableBulkCR.Location = New System.Drawing.Point(31, 120)
        Me.chkEnableBulkCR.Name = "chkEnableBulkCR"
        Me.chkEnableBulkCR.Size = New System.Drawing.Size(396, 16)
        Me.chkEnableBulkCR.TabIndex = 4
        Me.chkEnableBulkCR.Text = "Show the '&Bulk Controls Renamer' menu option"
        '
        'chkEnableNSM
        '
        Me.chkEnableNSM.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkEnableNSM.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnableNSM.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnableNSM.Location = New System.Drawing.Point(31, 144)
        Me.chkEnableNSM.Name = "chkEnableNSM"
        Me.chkEnableNSM.Size = New System.Drawing.Size(396, 16)
        Me.chkEnableNSM.TabIndex = 5
        Me.chkEnableNSM.Text = "Show the '&Naming Standards Manager' menu option"
        '
        'chkEnableWindows
        '
        Me.chkEnableWindows.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkEnableWindows.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnableWindows.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnableWindows.Location = New System.Drawing.Point(31, 168)
        Me.chkEnableWindows.Name = "chkEnableWindows"
        Me.chkEnableWindows.Size = New System.Drawing.Size(396, 16)
        Me.chkEnableWindows.TabIndex = 6
        Me.chkEnableWindows.Text = "Show the '&Windows Layout Manager' menu option"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "General"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 17)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Specific"
        '
        'chkSaveRestore
        '
        Me.chkSaveRestore.Location = New System.Drawing.Point(31, 31)
        Me.chkSaveRestore.Name = "chkSaveRestore"
        Me.chkSaveRestore.Size = New System.Drawing.Size(350, 17)
        Me.chkSaveRestore.TabIndex = 1
        Me.chkSaveRestore.Text = "Do n&ot show the CodeSMART toolbars if the addin is not loaded"
        '
        'chkEnableLN
        '
        Me.chkEnableLN.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.chkEnableLN.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnableLN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnableLN.Location = New System.Drawing.Point(31, 192)
        Me.chkEnableLN.Name = "chkEnableLN"
        Me.chkEnableLN.Size = New System.Drawing.Size(396, 16)
        Me.chkEnableLN.TabIndex = 7
        Me.chkEnableLN.Text = "Show the 'Insert/Remove &Line Numbers' menu options"
        '
        'ctlPane_Interface_Toolbar
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkEnableLN, Me.chkSaveRestore, Me.Label2, Me.Label1, Me.chkEnableWindows, Me.chkEnableNSM, Me.chkEnableBulkCR, Me.chkEnableChangeNT})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Interface_Toolbar"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkEnableNSM As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableLN As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveRestore As System.Windows.Forms.CheckBox
    Friend WithEvents tmrCheck As System.Windows.Forms.Timer
    Friend WithEvents chkEnableWindows As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableBulkCR As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkEnableChangeNT As System.Windows.Forms.CheckBox

End Class
