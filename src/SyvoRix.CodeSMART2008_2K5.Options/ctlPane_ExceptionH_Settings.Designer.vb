<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_ExceptionH_Settings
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
        Me.lblGeneral = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'chkEntryPoint
        '
        Me.chkEntryPoint.AutoSize = True
        Me.chkEntryPoint.Location = New System.Drawing.Point(12, 28)
        Me.chkEntryPoint.Name = "chkEntryPoint"
        Me.chkEntryPoint.Size = New System.Drawing.Size(260, 17)
        Me.chkEntryPoint.TabIndex = 0
        Me.chkEntryPoint.Text = "&Insert 'Try...Catch' blocks in entry-point routines"
        '
        'lblChooseThe
        '
        Me.lblChooseThe.AutoSize = True
        Me.lblChooseThe.Location = New System.Drawing.Point(28, 51)
        Me.lblChooseThe.Name = "lblChooseThe"
        Me.lblChooseThe.Size = New System.Drawing.Size(253, 13)
        Me.lblChooseThe.TabIndex = 1
        Me.lblChooseThe.Text = "&Choose the routine types for Try...Catch insertion:"
        '
        'chkEventHandler
        '
        Me.chkEventHandler.AutoSize = True
        Me.chkEventHandler.Location = New System.Drawing.Point(55, 72)
        Me.chkEventHandler.Name = "chkEventHandler"
        Me.chkEventHandler.Size = New System.Drawing.Size(181, 17)
        Me.chkEventHandler.TabIndex = 2
        Me.chkEventHandler.Text = "&Event handler routines (VB only)"
        '
        'chkImplementor
        '
        Me.chkImplementor.AutoSize = True
        Me.chkImplementor.Location = New System.Drawing.Point(55, 92)
        Me.chkImplementor.Name = "chkImplementor"
        Me.chkImplementor.Size = New System.Drawing.Size(220, 17)
        Me.chkImplementor.TabIndex = 3
        Me.chkImplementor.Text = "Interface i&mplementor routines (VB only)"
        '
        'chkConstructors
        '
        Me.chkConstructors.AutoSize = True
        Me.chkConstructors.Location = New System.Drawing.Point(55, 112)
        Me.chkConstructors.Name = "chkConstructors"
        Me.chkConstructors.Size = New System.Drawing.Size(88, 17)
        Me.chkConstructors.TabIndex = 4
        Me.chkConstructors.Text = "Co&nstructors"
        '
        'chkUseParentForEntryPoint
        '
        Me.chkUseParentForEntryPoint.AutoSize = True
        Me.chkUseParentForEntryPoint.Location = New System.Drawing.Point(28, 136)
        Me.chkUseParentForEntryPoint.Name = "chkUseParentForEntryPoint"
        Me.chkUseParentForEntryPoint.Size = New System.Drawing.Size(353, 17)
        Me.chkUseParentForEntryPoint.TabIndex = 5
        Me.chkUseParentForEntryPoint.Text = "&Use parent's handler scheme if the routine has no exception handler"
        '
        'lblForEntryPoint
        '
        Me.lblForEntryPoint.AutoSize = True
        Me.lblForEntryPoint.Location = New System.Drawing.Point(44, 153)
        Me.lblForEntryPoint.Name = "lblForEntryPoint"
        Me.lblForEntryPoint.Size = New System.Drawing.Size(45, 13)
        Me.lblForEntryPoint.TabIndex = 6
        Me.lblForEntryPoint.Text = "m&odifier"
        '
        'lblLabel2
        '
        Me.lblLabel2.AutoSize = True
        Me.lblLabel2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel2.Location = New System.Drawing.Point(11, 8)
        Me.lblLabel2.Name = "lblLabel2"
        Me.lblLabel2.Size = New System.Drawing.Size(163, 13)
        Me.lblLabel2.TabIndex = 7
        Me.lblLabel2.Text = "Ent&ry-point routine options:"
        '
        'lblLabel3
        '
        Me.lblLabel3.AutoSize = True
        Me.lblLabel3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel3.Location = New System.Drawing.Point(11, 179)
        Me.lblLabel3.Name = "lblLabel3"
        Me.lblLabel3.Size = New System.Drawing.Size(188, 13)
        Me.lblLabel3.TabIndex = 8
        Me.lblLabel3.Text = "Non entr&y-point routine options:"
        '
        'chkNonEntryPoint
        '
        Me.chkNonEntryPoint.AutoSize = True
        Me.chkNonEntryPoint.Location = New System.Drawing.Point(12, 199)
        Me.chkNonEntryPoint.Name = "chkNonEntryPoint"
        Me.chkNonEntryPoint.Size = New System.Drawing.Size(281, 17)
        Me.chkNonEntryPoint.TabIndex = 9
        Me.chkNonEntryPoint.Text = "Insert '&Try...Catch' blocks in non entry-point routines"
        '
        'lblForNonEntryPoint
        '
        Me.lblForNonEntryPoint.AutoSize = True
        Me.lblForNonEntryPoint.Location = New System.Drawing.Point(44, 241)
        Me.lblForNonEntryPoint.Name = "lblForNonEntryPoint"
        Me.lblForNonEntryPoint.Size = New System.Drawing.Size(45, 13)
        Me.lblForNonEntryPoint.TabIndex = 11
        Me.lblForNonEntryPoint.Text = "mo&difier"
        '
        'chkUseParentForNonEntryPoint
        '
        Me.chkUseParentForNonEntryPoint.AutoSize = True
        Me.chkUseParentForNonEntryPoint.Location = New System.Drawing.Point(28, 224)
        Me.chkUseParentForNonEntryPoint.Name = "chkUseParentForNonEntryPoint"
        Me.chkUseParentForNonEntryPoint.Size = New System.Drawing.Size(353, 17)
        Me.chkUseParentForNonEntryPoint.TabIndex = 10
        Me.chkUseParentForNonEntryPoint.Text = "U&se parent's handler scheme if the routine has no exception handler"
        '
        'chkEnableComments
        '
        Me.chkEnableComments.AutoSize = True
        Me.chkEnableComments.BackColor = System.Drawing.SystemColors.Control
        Me.chkEnableComments.Location = New System.Drawing.Point(12, 292)
        Me.chkEnableComments.Name = "chkEnableComments"
        Me.chkEnableComments.Size = New System.Drawing.Size(360, 17)
        Me.chkEnableComments.TabIndex = 12
        Me.chkEnableComments.Text = "Use CodeSM&ART special markers (makes automated removal possible)"
        Me.chkEnableComments.UseVisualStyleBackColor = False
        '
        'lblGeneral
        '
        Me.lblGeneral.AutoSize = True
        Me.lblGeneral.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGeneral.Location = New System.Drawing.Point(11, 267)
        Me.lblGeneral.Name = "lblGeneral"
        Me.lblGeneral.Size = New System.Drawing.Size(54, 13)
        Me.lblGeneral.TabIndex = 13
        Me.lblGeneral.Text = "&General:"
        '
        'ctlPane_ExceptionH_Settings
        '
        Me.Controls.Add(Me.lblGeneral)
        Me.Controls.Add(Me.chkEnableComments)
        Me.Controls.Add(Me.lblForNonEntryPoint)
        Me.Controls.Add(Me.chkUseParentForNonEntryPoint)
        Me.Controls.Add(Me.chkNonEntryPoint)
        Me.Controls.Add(Me.lblForEntryPoint)
        Me.Controls.Add(Me.chkUseParentForEntryPoint)
        Me.Controls.Add(Me.chkConstructors)
        Me.Controls.Add(Me.chkImplementor)
        Me.Controls.Add(Me.chkEventHandler)
        Me.Controls.Add(Me.lblChooseThe)
        Me.Controls.Add(Me.chkEntryPoint)
        Me.Controls.Add(Me.lblLabel2)
        Me.Controls.Add(Me.lblLabel3)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_ExceptionH_Settings"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkEntryPoint As System.Windows.Forms.CheckBox
    Friend WithEvents lblChooseThe As System.Windows.Forms.Label
    Friend WithEvents chkEventHandler As System.Windows.Forms.CheckBox
    Friend WithEvents chkImplementor As System.Windows.Forms.CheckBox
    Friend WithEvents chkConstructors As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseParentForEntryPoint As System.Windows.Forms.CheckBox
    Friend WithEvents lblForEntryPoint As System.Windows.Forms.Label
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label
    Friend WithEvents lblLabel3 As System.Windows.Forms.Label
    Friend WithEvents lblForNonEntryPoint As System.Windows.Forms.Label
    Friend WithEvents chkUseParentForNonEntryPoint As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableComments As System.Windows.Forms.CheckBox
    Friend WithEvents lblGeneral As System.Windows.Forms.Label
    Friend WithEvents chkNonEntryPoint As System.Windows.Forms.CheckBox
End Class
