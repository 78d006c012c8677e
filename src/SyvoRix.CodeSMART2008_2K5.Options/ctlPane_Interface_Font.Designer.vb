<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_Interface_Font
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlPane_Interface_Font))
        Me.lblExplorer = New System.Windows.Forms.Label
        Me.radExplorerDefault = New System.Windows.Forms.RadioButton
        Me.radExplorerCustom = New System.Windows.Forms.RadioButton
        Me.radResultCustom = New System.Windows.Forms.RadioButton
        Me.radResultDefault = New System.Windows.Forms.RadioButton
        Me.lblResults = New System.Windows.Forms.Label
        Me.pnlPanel1 = New System.Windows.Forms.Panel
        Me.pnlPanel2 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.PicImage = New System.Windows.Forms.PictureBox
        Me.pnlPanel1.SuspendLayout()
        Me.pnlPanel2.SuspendLayout()
        CType(Me.PicImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblExplorer
        '
        Me.lblExplorer.AutoSize = True
        Me.lblExplorer.Location = New System.Drawing.Point(12, 9)
        Me.lblExplorer.Name = "lblExplorer"
        Me.lblExplorer.Size = New System.Drawing.Size(358, 13)
        Me.lblExplorer.TabIndex = 0
        Me.lblExplorer.Text = "&Use this font for CodeSMART 'explorer' toolwindows (ex: Code Explorer):"
        '
        'radExplorerDefault
        '
        Me.radExplorerDefault.AutoSize = True
        Me.radExplorerDefault.Location = New System.Drawing.Point(3, 3)
        Me.radExplorerDefault.Name = "radExplorerDefault"
        Me.radExplorerDefault.Size = New System.Drawing.Size(214, 17)
        Me.radExplorerDefault.TabIndex = 1
        Me.radExplorerDefault.TabStop = True
        Me.radExplorerDefault.Text = "&The CodeSMART default font (Tahoma)"
        Me.radExplorerDefault.UseVisualStyleBackColor = True
        '
        'radExplorerCustom
        '
        Me.radExplorerCustom.AutoSize = True
        Me.radExplorerCustom.Location = New System.Drawing.Point(3, 25)
        Me.radExplorerCustom.Name = "radExplorerCustom"
        Me.radExplorerCustom.Size = New System.Drawing.Size(160, 17)
        Me.radExplorerCustom.TabIndex = 2
        Me.radExplorerCustom.TabStop = True
        Me.radExplorerCustom.Text = "T&he system font ('icon' font)"
        Me.radExplorerCustom.UseVisualStyleBackColor = True
        '
        'radResultCustom
        '
        Me.radResultCustom.AutoSize = True
        Me.radResultCustom.Location = New System.Drawing.Point(3, 25)
        Me.radResultCustom.Name = "radResultCustom"
        Me.radResultCustom.Size = New System.Drawing.Size(235, 17)
        Me.radResultCustom.TabIndex = 5
        Me.radResultCustom.TabStop = True
        Me.radResultCustom.Text = "Th&e Visual Studio 'Find Results Window' font"
        Me.radResultCustom.UseVisualStyleBackColor = True
        '
        'radResultDefault
        '
        Me.radResultDefault.AutoSize = True
        Me.radResultDefault.Location = New System.Drawing.Point(3, 3)
        Me.radResultDefault.Name = "radResultDefault"
        Me.radResultDefault.Size = New System.Drawing.Size(214, 17)
        Me.radResultDefault.TabIndex = 4
        Me.radResultDefault.TabStop = True
        Me.radResultDefault.Text = "The &CodeSMART default font (Tahoma)"
        Me.radResultDefault.UseVisualStyleBackColor = True
        '
        'lblResults
        '
        Me.lblResults.AutoSize = True
        Me.lblResults.Location = New System.Drawing.Point(12, 86)
        Me.lblResults.Name = "lblResults"
        Me.lblResults.Size = New System.Drawing.Size(359, 13)
        Me.lblResults.TabIndex = 3
        Me.lblResults.Text = "U&se this font for CodeSMART 'result' toolwindows (ex: Find and Replace):"
        '
        'pnlPanel1
        '
        Me.pnlPanel1.Controls.Add(Me.radExplorerDefault)
        Me.pnlPanel1.Controls.Add(Me.radExplorerCustom)
        Me.pnlPanel1.Location = New System.Drawing.Point(26, 25)
        Me.pnlPanel1.Name = "pnlPanel1"
        Me.pnlPanel1.Size = New System.Drawing.Size(376, 60)
        Me.pnlPanel1.TabIndex = 6
        '
        'pnlPanel2
        '
        Me.pnlPanel2.Controls.Add(Me.radResultDefault)
        Me.pnlPanel2.Controls.Add(Me.radResultCustom)
        Me.pnlPanel2.Location = New System.Drawing.Point(26, 102)
        Me.pnlPanel2.Name = "pnlPanel2"
        Me.pnlPanel2.Size = New System.Drawing.Size(376, 60)
        Me.pnlPanel2.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(32, 184)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(325, 13)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "&You need to restart CodeSMART for these settings to be effective"
        '
        'PicImage
        '
        Me.PicImage.Image = CType(resources.GetObject("PicImage.Image"), System.Drawing.Image)
        Me.PicImage.Location = New System.Drawing.Point(15, 180)
        Me.PicImage.Name = "PicImage"
        Me.PicImage.Size = New System.Drawing.Size(17, 16)
        Me.PicImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PicImage.TabIndex = 44
        Me.PicImage.TabStop = False
        '
        'ctlPane_Interface_Font
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PicImage)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pnlPanel2)
        Me.Controls.Add(Me.pnlPanel1)
        Me.Controls.Add(Me.lblResults)
        Me.Controls.Add(Me.lblExplorer)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_Interface_Font"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.pnlPanel1.ResumeLayout(False)
        Me.pnlPanel1.PerformLayout()
        Me.pnlPanel2.ResumeLayout(False)
        Me.pnlPanel2.PerformLayout()
        CType(Me.PicImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblExplorer As System.Windows.Forms.Label
    Friend WithEvents radExplorerDefault As System.Windows.Forms.RadioButton
    Friend WithEvents radExplorerCustom As System.Windows.Forms.RadioButton
    Friend WithEvents radResultCustom As System.Windows.Forms.RadioButton
    Friend WithEvents radResultDefault As System.Windows.Forms.RadioButton
    Friend WithEvents lblResults As System.Windows.Forms.Label
    Friend WithEvents pnlPanel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlPanel2 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PicImage As System.Windows.Forms.PictureBox

End Class
