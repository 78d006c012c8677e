Partial Friend Class ctlOptionsSelector
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents tv As System.Windows.Forms.TreeView
    Friend WithEvents imlTree As System.Windows.Forms.ImageList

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ctlOptionsSelector))
        Me.tv = New System.Windows.Forms.TreeView
        Me.imlTree = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'tv
        '
        Me.tv.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tv.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tv.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tv.HideSelection = False
        Me.tv.ImageIndex = -1
        Me.tv.Location = New System.Drawing.Point(5, 5)
        Me.tv.Name = "tv"
        Me.tv.SelectedImageIndex = -1
        Me.tv.ShowPlusMinus = False
        Me.tv.ShowRootLines = False
        Me.tv.Size = New System.Drawing.Size(162, 296)
        Me.tv.TabIndex = 0
        '
        'imlTree
        '
        Me.imlTree.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imlTree.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlTree.ImageStream = CType(resources.GetObject("imlTree.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlTree.TransparentColor = System.Drawing.Color.Purple
        '
        'ctlOptionsSelector
        '
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.tv})
        Me.Name = "ctlOptionsSelector"
        Me.Size = New System.Drawing.Size(170, 308)
        Me.ResumeLayout(False)

    End Sub

End Class
