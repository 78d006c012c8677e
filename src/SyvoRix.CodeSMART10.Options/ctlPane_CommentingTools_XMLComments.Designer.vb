<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_CommentingTools_XMLComments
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

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkEnableVB As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenerateOnBuild As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableCSharp As System.Windows.Forms.CheckBox
    Friend WithEvents btnWLCommand As System.Windows.Forms.Button
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label
    Friend WithEvents chkDocumentEventHandler As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkEnableVB = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkGenerateOnBuild = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkEnableCSharp = New System.Windows.Forms.CheckBox()
        Me.btnWLCommand = New System.Windows.Forms.Button()
        Me.lblLabel2 = New System.Windows.Forms.Label()
        Me.chkDocumentEventHandler = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkEnableVB
        '
        Me.chkEnableVB.AutoSize = True
        Me.chkEnableVB.Location = New System.Drawing.Point(28, 28)
        Me.chkEnableVB.Name = "chkEnableVB"
        Me.chkEnableVB.Size = New System.Drawing.Size(216, 17)
        Me.chkEnableVB.TabIndex = 1
        Me.chkEnableVB.Text = "&Enable XML comment templates support"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(28, 149)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(376, 28)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "CodeSMART offers support for custom XML Comment Templates. Click on the below but" & _
    "ton in order to modify these templates:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Visual Basic:"
        '
        'chkGenerateOnBuild
        '
        Me.chkGenerateOnBuild.AutoSize = True
        Me.chkGenerateOnBuild.Enabled = False
        Me.chkGenerateOnBuild.Location = New System.Drawing.Point(28, 289)
        Me.chkGenerateOnBuild.Name = "chkGenerateOnBuild"
        Me.chkGenerateOnBuild.Size = New System.Drawing.Size(280, 17)
        Me.chkGenerateOnBuild.TabIndex = 2
        Me.chkGenerateOnBuild.Text = "&Generate the XML documentation file on project build"
        Me.chkGenerateOnBuild.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(26, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "C#:"
        '
        'chkEnableCSharp
        '
        Me.chkEnableCSharp.AutoSize = True
        Me.chkEnableCSharp.Location = New System.Drawing.Point(28, 99)
        Me.chkEnableCSharp.Name = "chkEnableCSharp"
        Me.chkEnableCSharp.Size = New System.Drawing.Size(216, 17)
        Me.chkEnableCSharp.TabIndex = 5
        Me.chkEnableCSharp.Text = "E&nable XML comment templates support"
        '
        'btnWLCommand
        '
        Me.btnWLCommand.Location = New System.Drawing.Point(28, 187)
        Me.btnWLCommand.Name = "btnWLCommand"
        Me.btnWLCommand.Size = New System.Drawing.Size(216, 24)
        Me.btnWLCommand.TabIndex = 8
        Me.btnWLCommand.Text = "C&ustomize XML Comment Templates"
        '
        'lblLabel2
        '
        Me.lblLabel2.AutoSize = True
        Me.lblLabel2.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabel2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel2.Location = New System.Drawing.Point(12, 128)
        Me.lblLabel2.Name = "lblLabel2"
        Me.lblLabel2.Size = New System.Drawing.Size(70, 13)
        Me.lblLabel2.TabIndex = 6
        Me.lblLabel2.Text = "Templates:"
        '
        'chkDocumentEventHandler
        '
        Me.chkDocumentEventHandler.AutoSize = True
        Me.chkDocumentEventHandler.Location = New System.Drawing.Point(28, 49)
        Me.chkDocumentEventHandler.Name = "chkDocumentEventHandler"
        Me.chkDocumentEventHandler.Size = New System.Drawing.Size(290, 17)
        Me.chkDocumentEventHandler.TabIndex = 3
        Me.chkDocumentEventHandler.Text = "&For events, also document the event handler functions"
        '
        'ctlPane_CommentingTools_XMLComments
        '
        Me.Controls.Add(Me.chkDocumentEventHandler)
        Me.Controls.Add(Me.lblLabel2)
        Me.Controls.Add(Me.btnWLCommand)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.chkEnableCSharp)
        Me.Controls.Add(Me.chkGenerateOnBuild)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.chkEnableVB)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CommentingTools_XMLComments"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
