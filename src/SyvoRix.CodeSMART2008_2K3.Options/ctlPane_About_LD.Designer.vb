Partial Class ctlPane_About_LD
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
        Me.btnCheckFor = New System.Windows.Forms.Button
        Me.lblRevisionLevel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Command1
        '
        Me.Command1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command1.Location = New System.Drawing.Point(303, 176)
        Me.Command1.Name = "Command1"
        Me.Command1.Size = New System.Drawing.Size(110, 23)
        Me.Command1.TabIndex = 7
        Me.Command1.Text = "How To &Purchase"
        '
        'AxLinkEx1
        '
        Me.AxLinkEx1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AxLinkEx1.Location = New System.Drawing.Point(43, 83)
        Me.AxLinkEx1.Name = "AxLinkEx1"
        Me.AxLinkEx1.Size = New System.Drawing.Size(136, 24)
        Me.AxLinkEx1.TabIndex = 3
        Me.AxLinkEx1.TabStop = True
        Me.AxLinkEx1.Text = "http://www.vendor.example"
        '
        'Label7
        '
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(12, 83)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 16)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Web:"
        '
        'Text1
        '
        Me.Text1.AutoSize = False
        Me.Text1.BackColor = System.Drawing.SystemColors.Control
        Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Text1.Location = New System.Drawing.Point(20, 147)
        Me.Text1.Name = "Text1"
        Me.Text1.ReadOnly = True
        Me.Text1.Size = New System.Drawing.Size(296, 16)
        Me.Text1.TabIndex = 5
        Me.Text1.TabStop = False
        Me.Text1.Text = "-"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(20, 180)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(8, 14)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "-"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 168)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 14)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "License type"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 224)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(396, 35)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Warning: This computer program is protected by copyright law and international tr" & _
            "eaties. Unauthorized reproduction or distribution may result in severe civil and" & _
            " criminal penalties, and will be prosecuted to the maximum extent possible under" & _
            " the law."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(157, 14)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "This product is licensed to:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(12, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(169, 14)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Copyright (c) 1997-2008 SyvoRix"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(217, 14)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "SyvoRix CodeSMART 2009 for VS.NET"
        '
        'lblEvaluationVersion
        '
        Me.lblEvaluationVersion.AutoSize = True
        Me.lblEvaluationVersion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEvaluationVersion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEvaluationVersion.ForeColor = System.Drawing.Color.Red
        Me.lblEvaluationVersion.Location = New System.Drawing.Point(12, 103)
        Me.lblEvaluationVersion.Name = "lblEvaluationVersion"
        Me.lblEvaluationVersion.Size = New System.Drawing.Size(330, 14)
        Me.lblEvaluationVersion.TabIndex = 9
        Me.lblEvaluationVersion.Text = "FULL VERSION, NOT LICENSED - PLEASE RUN UNLOCKER"
        '
        'btnCheckFor
        '
        Me.btnCheckFor.Location = New System.Drawing.Point(303, 13)
        Me.btnCheckFor.Name = "btnCheckFor"
        Me.btnCheckFor.Size = New System.Drawing.Size(110, 23)
        Me.btnCheckFor.TabIndex = 1
        Me.btnCheckFor.Text = "Check For &Updates"
        '
        'lblRevisionLevel
        '
        Me.lblRevisionLevel.AutoSize = True
        Me.lblRevisionLevel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRevisionLevel.Location = New System.Drawing.Point(12, 29)
        Me.lblRevisionLevel.Name = "lblRevisionLevel"
        Me.lblRevisionLevel.Size = New System.Drawing.Size(126, 14)
        Me.lblRevisionLevel.TabIndex = 10
        Me.lblRevisionLevel.Text = "Revision level: FixPack 3"
        '
        'ctlPane_About_LD
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblRevisionLevel, Me.btnCheckFor, Me.lblEvaluationVersion, Me.Command1, Me.AxLinkEx1, Me.Label7, Me.Text1, Me.Label6, Me.Label5, Me.Label4, Me.Label3, Me.Label2, Me.Label1})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_About_LD"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub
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
    Friend WithEvents lblEvaluationVersion As System.Windows.Forms.Label
    Friend WithEvents btnCheckFor As System.Windows.Forms.Button
    Friend WithEvents lblRevisionLevel As System.Windows.Forms.Label

End Class
