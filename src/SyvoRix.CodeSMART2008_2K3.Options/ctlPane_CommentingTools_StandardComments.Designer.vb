Partial Class ctlPane_CommentingTools_StandardComments
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents WLCommand As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Image As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.WLCommand = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Image = New System.Windows.Forms.PictureBox
        CType(Me.Image, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WLCommand
        '
        Me.WLCommand.Location = New System.Drawing.Point(40, 60)
        Me.WLCommand.Name = "WLCommand"
        Me.WLCommand.Size = New System.Drawing.Size(201, 24)
        Me.WLCommand.TabIndex = 11
        Me.WLCommand.Text = "C&ustomize Comment Templates"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(38, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(349, 19)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Click on the below button in order to customize these templates:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(38, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(378, 16)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "These templates are used by the CodeSMART regular commenting tools."
        '
        'Image
        '
        Me.Image.Location = New System.Drawing.Point(10, 9)
        Me.Image.Name = "Image"
        Me.Image.Size = New System.Drawing.Size(17, 16)
        Me.Image.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Image.TabIndex = 7
        Me.Image.TabStop = False
        '
        'ctlPane_CommentingTools_StandardComments
        '
        Me.Controls.Add(Me.WLCommand)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Image)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CommentingTools_StandardComments"
        Me.Size = New System.Drawing.Size(422, 409)
        CType(Me.Image, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
