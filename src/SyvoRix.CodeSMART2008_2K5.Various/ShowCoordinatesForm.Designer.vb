<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShowCoordinatesForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkEnableCoord As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents frameTitle As System.Windows.Forms.GroupBox
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents lblStatic As System.Windows.Forms.Label
    Friend WithEvents picDH_ON As System.Windows.Forms.PictureBox
    Friend WithEvents picDH_OFF As System.Windows.Forms.PictureBox
    Friend WithEvents chkEnableSizer As System.Windows.Forms.CheckBox
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents chkEnableFastMover As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableFineMover As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShowCoordinatesForm))
        Me.picDH_ON = New System.Windows.Forms.PictureBox
        Me.chkEnableCoord = New System.Windows.Forms.CheckBox
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.chkEnableSizer = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.frameTitle = New System.Windows.Forms.GroupBox
        Me.lblHint = New System.Windows.Forms.Label
        Me.lblStatic = New System.Windows.Forms.Label
        Me.lblExplanation = New System.Windows.Forms.Label
        Me.chkEnableFastMover = New System.Windows.Forms.CheckBox
        Me.chkEnableFineMover = New System.Windows.Forms.CheckBox
        Me.picDH_OFF = New System.Windows.Forms.PictureBox
        CType(Me.picDH_ON, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frameTitle.SuspendLayout()
        CType(Me.picDH_OFF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picDH_ON
        '
        Me.picDH_ON.Image = CType(resources.GetObject("picDH_ON.Image"), System.Drawing.Image)
        Me.picDH_ON.Location = New System.Drawing.Point(26, 168)
        Me.picDH_ON.Name = "picDH_ON"
        Me.picDH_ON.Size = New System.Drawing.Size(317, 39)
        Me.picDH_ON.TabIndex = 33
        Me.picDH_ON.TabStop = False
        '
        'chkEnableCoord
        '
        Me.chkEnableCoord.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnableCoord.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnableCoord.Location = New System.Drawing.Point(10, 144)
        Me.chkEnableCoord.Name = "chkEnableCoord"
        Me.chkEnableCoord.Size = New System.Drawing.Size(343, 17)
        Me.chkEnableCoord.TabIndex = 3
        Me.chkEnableCoord.Text = "&Show the selected control name, position and size information"
        '
        'cmdHelp
        '
        Me.cmdHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(6, 216)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(66, 23)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "&Help"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(327, 216)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(66, 23)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(256, 216)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(66, 23)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "&OK"
        '
        'chkEnableSizer
        '
        Me.chkEnableSizer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnableSizer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnableSizer.Location = New System.Drawing.Point(10, 120)
        Me.chkEnableSizer.Name = "chkEnableSizer"
        Me.chkEnableSizer.Size = New System.Drawing.Size(385, 16)
        Me.chkEnableSizer.TabIndex = 2
        Me.chkEnableSizer.Text = "Enable the designer control(s) fine si&ze adjuster (Shift+Arrows)"
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(-14, 209)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(422, 2)
        Me.Label4.TabIndex = 10
        '
        'frameTitle
        '
        Me.frameTitle.BackColor = System.Drawing.SystemColors.Window
        Me.frameTitle.Controls.Add(Me.lblHint)
        Me.frameTitle.Controls.Add(Me.lblStatic)
        Me.frameTitle.Controls.Add(Me.lblExplanation)
        Me.frameTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameTitle.Location = New System.Drawing.Point(-2, -7)
        Me.frameTitle.Name = "frameTitle"
        Me.frameTitle.Size = New System.Drawing.Size(419, 73)
        Me.frameTitle.TabIndex = 7
        Me.frameTitle.TabStop = False
        '
        'lblHint
        '
        Me.lblHint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHint.Location = New System.Drawing.Point(41, 40)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(353, 26)
        Me.lblHint.TabIndex = 4
        Me.lblHint.Text = "Check if you want to display the name, position and size of the selected control in the Visual Studio status bar, as shown in the example below."
        '
        'lblStatic
        '
        Me.lblStatic.AutoSize = True
        Me.lblStatic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatic.Location = New System.Drawing.Point(10, 40)
        Me.lblStatic.Name = "lblStatic"
        Me.lblStatic.Size = New System.Drawing.Size(33, 13)
        Me.lblStatic.TabIndex = 2
        Me.lblStatic.Text = "Hint:"
        '
        'lblExplanation
        '
        Me.lblExplanation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExplanation.Location = New System.Drawing.Point(10, 12)
        Me.lblExplanation.Name = "lblExplanation"
        Me.lblExplanation.Size = New System.Drawing.Size(406, 27)
        Me.lblExplanation.TabIndex = 0
        Me.lblExplanation.Text = "Here you can configure the Designer Assistant, which assists you in moving/resizing and getting information on designer controls."
        '
        'chkEnableFastMover
        '
        Me.chkEnableFastMover.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnableFastMover.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnableFastMover.Location = New System.Drawing.Point(10, 97)
        Me.chkEnableFastMover.Name = "chkEnableFastMover"
        Me.chkEnableFastMover.Size = New System.Drawing.Size(378, 17)
        Me.chkEnableFastMover.TabIndex = 1
        Me.chkEnableFastMover.Text = "Enable the designer control(s) f&ast position adjuster (Ctrl+Shift+Arrows)"
        '
        'chkEnableFineMover
        '
        Me.chkEnableFineMover.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnableFineMover.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnableFineMover.Location = New System.Drawing.Point(10, 75)
        Me.chkEnableFineMover.Name = "chkEnableFineMover"
        Me.chkEnableFineMover.Size = New System.Drawing.Size(377, 17)
        Me.chkEnableFineMover.TabIndex = 0
        Me.chkEnableFineMover.Text = "Enable the designer control(s) fi&ne position adjuster (Ctrl+Arrows)"
        '
        'picDH_OFF
        '
        Me.picDH_OFF.Image = CType(resources.GetObject("picDH_OFF.Image"), System.Drawing.Image)
        Me.picDH_OFF.Location = New System.Drawing.Point(26, 168)
        Me.picDH_OFF.Name = "picDH_OFF"
        Me.picDH_OFF.Size = New System.Drawing.Size(317, 39)
        Me.picDH_OFF.TabIndex = 38
        Me.picDH_OFF.TabStop = False
        Me.picDH_OFF.Visible = False
        '
        'ShowCoordinatesForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(399, 246)
        Me.Controls.Add(Me.chkEnableFineMover)
        Me.Controls.Add(Me.chkEnableFastMover)
        Me.Controls.Add(Me.frameTitle)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.chkEnableSizer)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkEnableCoord)
        Me.Controls.Add(Me.picDH_ON)
        Me.Controls.Add(Me.picDH_OFF)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ShowCoordinatesForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Designer Assistant - by CodeSMART"
        CType(Me.picDH_ON, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frameTitle.ResumeLayout(False)
        Me.frameTitle.PerformLayout()
        CType(Me.picDH_OFF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
