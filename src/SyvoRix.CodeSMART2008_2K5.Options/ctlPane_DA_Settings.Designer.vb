Imports SyvoRix.CodeSMART2008_2K5.Globals
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_DA_Settings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlPane_DA_Settings))
        Me.btnCustomize = New System.Windows.Forms.Button
        Me.lblLabel1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnCustomize
        '
        Me.btnCustomize.Location = New System.Drawing.Point(15, 55)
        Me.btnCustomize.Name = "btnCustomize"
        Me.btnCustomize.Size = New System.Drawing.Size(180, 24)
        Me.btnCustomize.TabIndex = 3
        Me.btnCustomize.Text = "C&ustomize Designer Analyzer"
        Me.btnCustomize.UseVisualStyleBackColor = True
        '
        'lblLabel1
        '
        Me.lblLabel1.Location = New System.Drawing.Point(12, 9)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(383, 43)
        Me.lblLabel1.TabIndex = 2
        Me.lblLabel1.Text = resources.GetString("lblLabel1.Text")
        '
        'ctlPane_DA_Settings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnCustomize)
        Me.Controls.Add(Me.lblLabel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Name = "ctlPane_DA_Settings"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCustomize As System.Windows.Forms.Button
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label

End Class
