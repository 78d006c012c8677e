<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FCodeDbPathInit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label
    Friend WithEvents lblLabel3 As System.Windows.Forms.Label
    Friend WithEvents rdbBrowse As System.Windows.Forms.RadioButton
    Friend WithEvents rdbCreate As System.Windows.Forms.RadioButton
    Friend WithEvents rdbOffline As System.Windows.Forms.RadioButton
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblLabel4 As System.Windows.Forms.Label
    Friend WithEvents pnlPath As System.Windows.Forms.Panel
    Friend WithEvents lblPath As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FCodeDbPathInit))
      Me.PictureBox1 = New System.Windows.Forms.PictureBox
      Me.lblLabel1 = New System.Windows.Forms.Label
      Me.lblLabel2 = New System.Windows.Forms.Label
      Me.lblLabel3 = New System.Windows.Forms.Label
      Me.rdbBrowse = New System.Windows.Forms.RadioButton
      Me.rdbCreate = New System.Windows.Forms.RadioButton
      Me.rdbOffline = New System.Windows.Forms.RadioButton
      Me.cmdOK = New System.Windows.Forms.Button
      Me.lblLabel4 = New System.Windows.Forms.Label
      Me.pnlPath = New System.Windows.Forms.Panel
      Me.lblPath = New System.Windows.Forms.Label
      CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.pnlPath.SuspendLayout()
      Me.SuspendLayout()
      '
      'PictureBox1
      '
      Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
      Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
      Me.PictureBox1.Name = "PictureBox1"
      Me.PictureBox1.Size = New System.Drawing.Size(34, 34)
      Me.PictureBox1.TabIndex = 0
      Me.PictureBox1.TabStop = False
      '
      'lblLabel1
      '
      Me.lblLabel1.AutoSize = True
      Me.lblLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblLabel1.Location = New System.Drawing.Point(58, 20)
      Me.lblLabel1.Name = "lblLabel1"
      Me.lblLabel1.Size = New System.Drawing.Size(335, 13)
      Me.lblLabel1.TabIndex = 0
      Me.lblLabel1.Text = "CodeSMART could not locate the 'Personal.mdb' database."
      '
      'lblLabel2
      '
      Me.lblLabel2.AutoSize = True
      Me.lblLabel2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblLabel2.Location = New System.Drawing.Point(5, 52)
      Me.lblLabel2.Name = "lblLabel2"
      Me.lblLabel2.Size = New System.Drawing.Size(323, 13)
      Me.lblLabel2.TabIndex = 1
      Me.lblLabel2.Text = "The database was expected to be found at the following location:"
      '
      'lblLabel3
      '
      Me.lblLabel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.lblLabel3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblLabel3.Location = New System.Drawing.Point(7, 109)
      Me.lblLabel3.Name = "lblLabel3"
      Me.lblLabel3.Size = New System.Drawing.Size(90, 14)
      Me.lblLabel3.TabIndex = 4
      Me.lblLabel3.Text = "Resolution:"
      '
      'rdbBrowse
      '
      Me.rdbBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.rdbBrowse.Checked = True
      Me.rdbBrowse.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.rdbBrowse.Location = New System.Drawing.Point(15, 127)
      Me.rdbBrowse.Name = "rdbBrowse"
      Me.rdbBrowse.Size = New System.Drawing.Size(324, 17)
      Me.rdbBrowse.TabIndex = 5
      Me.rdbBrowse.TabStop = True
      Me.rdbBrowse.Text = "&Browse for an existing or previously used database"
      '
      'rdbCreate
      '
      Me.rdbCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.rdbCreate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.rdbCreate.Location = New System.Drawing.Point(15, 148)
      Me.rdbCreate.Name = "rdbCreate"
      Me.rdbCreate.Size = New System.Drawing.Size(328, 17)
      Me.rdbCreate.TabIndex = 6
      Me.rdbCreate.Text = "&Create a default database at a specified location"
      '
      'rdbOffline
      '
      Me.rdbOffline.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.rdbOffline.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.rdbOffline.Location = New System.Drawing.Point(15, 170)
      Me.rdbOffline.Name = "rdbOffline"
      Me.rdbOffline.Size = New System.Drawing.Size(330, 17)
      Me.rdbOffline.TabIndex = 7
      Me.rdbOffline.Text = "&Work offline"
      '
      'cmdOK
      '
      Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
      Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.cmdOK.Location = New System.Drawing.Point(353, 205)
      Me.cmdOK.Name = "cmdOK"
      Me.cmdOK.Size = New System.Drawing.Size(66, 22)
      Me.cmdOK.TabIndex = 8
      Me.cmdOK.Text = "&OK"
      '
      'lblLabel4
      '
      Me.lblLabel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.lblLabel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.lblLabel4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblLabel4.Location = New System.Drawing.Point(-25, 196)
      Me.lblLabel4.Name = "lblLabel4"
      Me.lblLabel4.Size = New System.Drawing.Size(470, 2)
      Me.lblLabel4.TabIndex = 9
      '
      'pnlPath
      '
      Me.pnlPath.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                  Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.pnlPath.Controls.Add(Me.lblPath)
      Me.pnlPath.Location = New System.Drawing.Point(5, 69)
      Me.pnlPath.Name = "pnlPath"
      Me.pnlPath.Size = New System.Drawing.Size(415, 32)
      Me.pnlPath.TabIndex = 2
      '
      'lblPath
      '
      Me.lblPath.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                  Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.lblPath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.lblPath.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblPath.Location = New System.Drawing.Point(0, 0)
      Me.lblPath.Name = "lblPath"
      Me.lblPath.Size = New System.Drawing.Size(415, 32)
      Me.lblPath.TabIndex = 3
      Me.lblPath.Text = "[DBPath]"
      '
      'FCodeDbPathInit
      '
      Me.AcceptButton = Me.cmdOK
      Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
      Me.ClientSize = New System.Drawing.Size(425, 233)
      Me.Controls.Add(Me.pnlPath)
      Me.Controls.Add(Me.lblLabel4)
      Me.Controls.Add(Me.cmdOK)
      Me.Controls.Add(Me.rdbOffline)
      Me.Controls.Add(Me.rdbCreate)
      Me.Controls.Add(Me.rdbBrowse)
      Me.Controls.Add(Me.lblLabel3)
      Me.Controls.Add(Me.lblLabel2)
      Me.Controls.Add(Me.lblLabel1)
      Me.Controls.Add(Me.PictureBox1)
      Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.Location = New System.Drawing.Point(0, 10)
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "FCodeDbPathInit"
      Me.ShowIcon = False
      Me.ShowInTaskbar = False
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "CodeSMART Database Problem"
      CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
      Me.pnlPath.ResumeLayout(False)
      Me.ResumeLayout(False)
      Me.PerformLayout()

    End Sub

End Class
