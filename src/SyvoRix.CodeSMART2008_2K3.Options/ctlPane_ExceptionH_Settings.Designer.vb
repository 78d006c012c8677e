Partial Class ctlPane_ExceptionH_Settings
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
        Me.chkEntryPoint = New System.Windows.Forms.CheckBox
        Me.lblChooseThe = New System.Windows.Forms.Label
        Me.chkEventHandler = New System.Windows.Forms.CheckBox
        Me.chkImplementor = New System.Windows.Forms.CheckBox
        Me.chkConstructors = New System.Windows.Forms.CheckBox
        Me.chkUseParentForEntryPoint = New System.Windows.Forms.CheckBox
        Me.lblForEntryPoint = New System.Windows.Forms.Label
        Me.lblLabel2 = New System.Windows.Forms.Label
        Me.lblLabel3 = New System.Windows.Forms.Label
        Me.chkNonEntryPoint = New System.Windows.Forms.CheckBox
        Me.lblForNonEntryPoint = New System.Windows.Forms.Label
        Me.chkUseParentForNonEntryPoint = New System.Windows.Forms.CheckBox
        Me.chkEnableComments = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'chkEntryPoint
        '
        Me.chkEntryPoint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEntryPoint.Location = New System.Drawing.Point(12, 28)
        Me.chkEntryPoint.Name = "chkEntryPoint"
        Me.chkEntryPoint.Size = New System.Drawing.Size(310, 16)
        Me.chkEntryPoint.TabIndex = 0
        Me.chkEntryPoint.Text = "&Insert 'Try...Catch' blocks in entry-point routines"
        '
        'lblChooseThe
        '
        Me.lblChooseThe.AutoSize = True
        Me.lblChooseThe.Location = New System.Drawing.Point(28, 51)
        Me.lblChooseThe.Name = "lblChooseThe"
        Me.lblChooseThe.Size = New System.Drawing.Size(255, 14)
        Me.lblChooseThe.TabIndex = 1
        Me.lblChooseThe.Text = "Choose the routine types for Try...Catch insertion:"
        '
        'chkEventHandler
        '
        Me.chkEventHandler.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEventHandler.Location = New System.Drawing.Point(55, 72)
        Me.chkEventHandler.Name = "chkEventHandler"
        Me.chkEventHandler.Size = New System.Drawing.Size(274, 16)
        Me.chkEventHandler.TabIndex = 2
        Me.chkEventHandler.Text = "&Event handler routines (VB.NET only)"
        '
        'chkImplementor
        '
        Me.chkImplementor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkImplementor.Location = New System.Drawing.Point(55, 92)
        Me.chkImplementor.Name = "chkImplementor"
        Me.chkImplementor.Size = New System.Drawing.Size(270, 18)
        Me.chkImplementor.TabIndex = 3
        Me.chkImplementor.Text = "Interface i&mplementor routines (VB.NET only)"
        '
        'chkConstructors
        '
        Me.chkConstructors.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkConstructors.Location = New System.Drawing.Point(55, 112)
        Me.chkConstructors.Name = "chkConstructors"
        Me.chkConstructors.Size = New System.Drawing.Size(272, 18)
        Me.chkConstructors.TabIndex = 4
        Me.chkConstructors.Text = "Co&nstructors"
        '
        'chkUseParentForEntryPoint
        '
        Me.chkUseParentForEntryPoint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkUseParentForEntryPoint.Location = New System.Drawing.Point(28, 136)
        Me.chkUseParentForEntryPoint.Name = "chkUseParentForEntryPoint"
        Me.chkUseParentForEntryPoint.Size = New System.Drawing.Size(372, 16)
        Me.chkUseParentForEntryPoint.TabIndex = 5
        Me.chkUseParentForEntryPoint.Text = "&Use parent's handler scheme if the routine has no exception handler"
        '
        'lblForEntryPoint
        '
        Me.lblForEntryPoint.Location = New System.Drawing.Point(44, 153)
        Me.lblForEntryPoint.Name = "lblForEntryPoint"
        Me.lblForEntryPoint.Size = New System.Drawing.Size(270, 14)
        Me.lblForEntryPoint.TabIndex = 6
        Me.lblForEntryPoint.Text = "modifier"
        '
        'lblLabel2
        '
        Me.lblLabel2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel2.Location = New System.Drawing.Point(11, 8)
        Me.lblLabel2.Name = "lblLabel2"
        Me.lblLabel2.Size = New System.Drawing.Size(218, 22)
        Me.lblLabel2.TabIndex = 7
        Me.lblLabel2.Text = "Entry-point routine options:"
        '
        'lblLabel3
        '
        Me.lblLabel3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel3.Location = New System.Drawing.Point(11, 179)
        Me.lblLabel3.Name = "lblLabel3"
        Me.lblLabel3.Size = New System.Drawing.Size(218, 22)
        Me.lblLabel3.TabIndex = 8
        Me.lblLabel3.Text = "Non entry-point routine options:"
        '
        'chkNonEntryPoint
        '
        Me.chkNonEntryPoint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNonEntryPoint.Location = New System.Drawing.Point(12, 199)
        Me.chkNonEntryPoint.Name = "chkNonEntryPoint"
        Me.chkNonEntryPoint.Size = New System.Drawing.Size(314, 18)
        Me.chkNonEntryPoint.TabIndex = 9
        Me.chkNonEntryPoint.Text = "Insert '&Try...Catch' blocks in non entry-point routines"
        '
        'lblForNonEntryPoint
        '
        Me.lblForNonEntryPoint.Location = New System.Drawing.Point(44, 241)
        Me.lblForNonEntryPoint.Name = "lblForNonEntryPoint"
        Me.lblForNonEntryPoint.Size = New System.Drawing.Size(270, 14)
        Me.lblForNonEntryPoint.TabIndex = 11
        Me.lblForNonEntryPoint.Text = "modifier"
        '
        'chkUseParentForNonEntryPoint
        '
        Me.chkUseParentForNonEntryPoint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkUseParentForNonEntryPoint.Location = New System.Drawing.Point(28, 224)
        Me.chkUseParentForNonEntryPoint.Name = "chkUseParentForNonEntryPoint"
        Me.chkUseParentForNonEntryPoint.Size = New System.Drawing.Size(372, 16)
        Me.chkUseParentForNonEntryPoint.TabIndex = 10
        Me.chkUseParentForNonEntryPoint.Text = "U&se parent's handler scheme if the routine has no exception handler"
        '
        'chkEnableComments
        '
        Me.chkEnableComments.BackColor = System.Drawing.SystemColors.Control
        Me.chkEnableComments.Location = New System.Drawing.Point(12, 290)
        Me.chkEnableComments.Name = "chkEnableComments"
        Me.chkEnableComments.Size = New System.Drawing.Size(402, 16)
        Me.chkEnableComments.TabIndex = 12
        Me.chkEnableComments.Text = "Use CodeSMART special markers (makes automated removal possible)"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(11, 269)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(218, 22)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "General:"
        '
        'ctlPane_ExceptionH_Settings
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.chkEnableComments, Me.lblForNonEntryPoint, Me.chkUseParentForNonEntryPoint, Me.chkNonEntryPoint, Me.lblForEntryPoint, Me.chkUseParentForEntryPoint, Me.chkConstructors, Me.chkImplementor, Me.chkEventHandler, Me.lblChooseThe, Me.chkEntryPoint, Me.lblLabel2, Me.lblLabel3})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_ExceptionH_Settings"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkUseParentForNonEntryPoint As System.Windows.Forms.CheckBox
    Friend WithEvents chkNonEntryPoint As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableComments As System.Windows.Forms.CheckBox

    Friend WithEvents lblForNonEntryPoint As System.Windows.Forms.Label
    Friend WithEvents lblForEntryPoint As System.Windows.Forms.Label
    Friend WithEvents chkUseParentForEntryPoint As System.Windows.Forms.CheckBox
    Friend WithEvents chkConstructors As System.Windows.Forms.CheckBox
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label
    Friend WithEvents chkImplementor As System.Windows.Forms.CheckBox
    Friend WithEvents lblLabel3 As System.Windows.Forms.Label
    Friend WithEvents chkEventHandler As System.Windows.Forms.CheckBox
    Friend WithEvents lblChooseThe As System.Windows.Forms.Label
    Friend WithEvents chkEntryPoint As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
