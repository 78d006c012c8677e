Partial Friend Class ctlPane_CommentingTools_XMLComments
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnWLCommand As System.Windows.Forms.Button
    Friend WithEvents chkEnableCSharp As System.Windows.Forms.CheckBox
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkGenerateOnBuild As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableVB As System.Windows.Forms.CheckBox
    Friend WithEvents chkDocumentEventHandler As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkEnableVB = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkGenerateOnBuild = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkEnableCSharp = New System.Windows.Forms.CheckBox
        Me.btnWLCommand = New System.Windows.Forms.Button
        Me.lblLabel2 = New System.Windows.Forms.Label
        Me.chkDocumentEventHandler = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkEnableVB
        '
        Me.chkEnableVB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnableVB.Location = New System.Drawing.Point(28, 28)
        Me.chkEnableVB.Name = "chkEnableVB"
        Me.chkEnableVB.Size = New System.Drawing.Size(294, 17)
        Me.chkEnableVB.TabIndex = 1
        Me.chkEnableVB.Text = "&Enable XML comment templates support"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(28, 170)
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
        Me.Label1.Size = New System.Drawing.Size(76, 14)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Visual Basic:"
        '
        'chkGenerateOnBuild
        '
        Me.chkGenerateOnBuild.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkGenerateOnBuild.Location = New System.Drawing.Point(28, 50)
        Me.chkGenerateOnBuild.Name = "chkGenerateOnBuild"
        Me.chkGenerateOnBuild.Size = New System.Drawing.Size(294, 17)
        Me.chkGenerateOnBuild.TabIndex = 2
        Me.chkGenerateOnBuild.Text = "&Generate the XML documentation file on project build"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(25, 14)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "C#:"
        '
        'chkEnableCSharp
        '
        Me.chkEnableCSharp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnableCSharp.Location = New System.Drawing.Point(28, 120)
        Me.chkEnableCSharp.Name = "chkEnableCSharp"
        Me.chkEnableCSharp.Size = New System.Drawing.Size(294, 17)
        Me.chkEnableCSharp.TabIndex = 5
        Me.chkEnableCSharp.Text = "E&nable XML comment templates support"
        '
        'btnWLCommand
        '
        Me.btnWLCommand.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnWLCommand.Location = New System.Drawing.Point(28, 208)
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
        Me.lblLabel2.Location = New System.Drawing.Point(12, 149)
        Me.lblLabel2.Name = "lblLabel2"
        Me.lblLabel2.Size = New System.Drawing.Size(67, 14)
        Me.lblLabel2.TabIndex = 6
        Me.lblLabel2.Text = "Templates:"
        '
        'chkDocumentEventHandler
        '
        Me.chkDocumentEventHandler.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDocumentEventHandler.Location = New System.Drawing.Point(28, 72)
        Me.chkDocumentEventHandler.Name = "chkDocumentEventHandler"
        Me.chkDocumentEventHandler.Size = New System.Drawing.Size(294, 17)
        Me.chkDocumentEventHandler.TabIndex = 3
        Me.chkDocumentEventHandler.Text = "&For events, also document the event handler functions"
        '
        'ctlPane_CommentingTools_XMLComments
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkDocumentEventHandler, Me.lblLabel2, Me.btnWLCommand, Me.Label3, Me.chkEnableCSharp, Me.chkGenerateOnBuild, Me.Label1, Me.Label4, Me.chkEnableVB})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CommentingTools_XMLComments"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub

End Class
