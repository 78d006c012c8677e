Partial Class ctlPane_About_LD
    Inherits System.Windows.Forms.UserControl

    'ctlPane_About_LD overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Command1 As System.Windows.Forms.Button
    Friend WithEvents AxLinkEx1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCheckFor1 As System.Windows.Forms.Button
    Friend WithEvents lblRevisionLevel As System.Windows.Forms.Label
    Friend WithEvents lblEvaluationVersion As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlPane_About_LD))
        Me.Command1 = New System.Windows.Forms.Button
        Me.AxLinkEx1 = New System.Windows.Forms.LinkLabel
        Me.Label7 = New System.Windows.Forms.Label
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblEvaluationVersion = New System.Windows.Forms.Label
        Me.btnCheckFor1 = New System.Windows.Forms.Button
        Me.lblRevisionLevel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Command1
        '
        Me.Command1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command1.Location = New System.Drawing.Point(301, 178)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(110, 23)
        Me.Command1.TabIndex = 7
        Me.Command1.Text = "How To &Purchase"
        '
        'AxLinkEx1
        '
        Me.AxLinkEx1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AxLinkEx1.Location = New System.Drawing.Point(43, 85)
        Me.AxLinkEx1.Name = "AxLinkEx1"
        Me.AxLinkEx1.Size = New System.Drawing.Size(136, 24)
        Me.AxLinkEx1.TabIndex = 3
        Me.AxLinkEx1.TabStop = True
        Me.AxLinkEx1.Text = "http://www.syvorix.com" '<---- SYVORIX WEB PAGE (DO NOT DELETE COMMENT)
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(12, 85)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 16)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Web:"
        '
        'Text1
        '
        Me.Text1.BackColor = System.Drawing.SystemColors.Control
        Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Text1.Location = New System.Drawing.Point(20, 149)
        Me.Text1.Name = "Text1"
        Me.Text1.ReadOnly = True
        Me.Text1.Size = New System.Drawing.Size(296, 14)
        Me.Text1.TabIndex = 5
        Me.Text1.TabStop = False
        Me.Text1.Text = "-"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(20, 188)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(11, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "-"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 170)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(78, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "License type"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 226)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(396, 53)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = resources.GetString("Label4.Text")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 130)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(156, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "This product is licensed to:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Label2.Location = New System.Drawing.Point(12, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(166, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Copyright (c) 1997-2008 SyvoRix" '<---- SYVORIX (DO NOT DELETE COMMENT)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(213, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "SyvoRix CodeSMART 2009 for VS.NET" '<---- SYVORIX CAPTION (DO NOT DELETE COMMENT)
        '
        'lblEvaluationVersion
        '
        Me.lblEvaluationVersion.AutoSize = True
        Me.lblEvaluationVersion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEvaluationVersion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEvaluationVersion.ForeColor = System.Drawing.Color.Red
        Me.lblEvaluationVersion.Location = New System.Drawing.Point(12, 105)
        Me.lblEvaluationVersion.Name = "lblEvaluationVersion"
        Me.lblEvaluationVersion.Size = New System.Drawing.Size(304, 13)
        Me.lblEvaluationVersion.TabIndex = 9
        Me.lblEvaluationVersion.Text = "FULL VERSION, NOT LICENSED - PLEASE RUN UNLOCKER"
        '
        'btnCheckFor1
        '
        Me.btnCheckFor1.Location = New System.Drawing.Point(301, 12)
        Me.btnCheckFor1.Name = "btnCheckFor1"
        Me.btnCheckFor1.Size = New System.Drawing.Size(110, 23)
        Me.btnCheckFor1.TabIndex = 1
        Me.btnCheckFor1.Text = "Check For &Updates"
        Me.btnCheckFor1.UseVisualStyleBackColor = True
        '
        'lblRevisionLevel
        '
        Me.lblRevisionLevel.AutoSize = True
        Me.lblRevisionLevel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRevisionLevel.Location = New System.Drawing.Point(12, 30)
        Me.lblRevisionLevel.Name = "lblRevisionLevel"
        Me.lblRevisionLevel.Size = New System.Drawing.Size(124, 13)
        Me.lblRevisionLevel.TabIndex = 10
        Me.lblRevisionLevel.Text = "Revision level: FixPack 3"
        '
        'ctlPane_About_LD
        '
        Me.Controls.Add(Me.lblRevisionLevel)
        Me.Controls.Add(Me.btnCheckFor1)
        Me.Controls.Add(Me.lblEvaluationVersion)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.AxLinkEx1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Name = "ctlPane_About_LD"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
