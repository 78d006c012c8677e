<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_CodingTools_StandardParameters
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbStdParameters As System.Windows.Forms.ComboBox
    Friend WithEvents txtFormat As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnDefault As System.Windows.Forms.Button
    Friend WithEvents Image As System.Windows.Forms.PictureBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlPane_CodingTools_StandardParameters))
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbStdParameters = New System.Windows.Forms.ComboBox()
        Me.txtFormat = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnDefault = New System.Windows.Forms.Button()
        Me.Image = New System.Windows.Forms.PictureBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        CType(Me.Image, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(394, 41)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Select a CodeSMART standard parameter from the list and use the corresponding tex" & _
            "t-box to provide your own custom format. Click Default to go back to the paramet" & _
            "er's implicit format."
        '
        'cmbStdParameters
        '
        Me.cmbStdParameters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStdParameters.Location = New System.Drawing.Point(12, 87)
        Me.cmbStdParameters.Name = "cmbStdParameters"
        Me.cmbStdParameters.Size = New System.Drawing.Size(170, 21)
        Me.cmbStdParameters.TabIndex = 2
        '
        'txtFormat
        '
        Me.txtFormat.Location = New System.Drawing.Point(194, 87)
        Me.txtFormat.Name = "txtFormat"
        Me.txtFormat.Size = New System.Drawing.Size(150, 21)
        Me.txtFormat.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 70)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "&Standard Parameter:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(193, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(45, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "&Format:"
        '
        'btnDefault
        '
        Me.btnDefault.Location = New System.Drawing.Point(356, 87)
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.Size = New System.Drawing.Size(50, 21)
        Me.btnDefault.TabIndex = 5
        Me.btnDefault.Text = "&Default"
        '
        'Image
        '
        Me.Image.Image = CType(resources.GetObject("Image.Image"), System.Drawing.Image)
        Me.Image.Location = New System.Drawing.Point(12, 120)
        Me.Image.Name = "Image"
        Me.Image.Size = New System.Drawing.Size(17, 16)
        Me.Image.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Image.TabIndex = 12
        Me.Image.TabStop = False
        '
        'lblDescription
        '
        Me.lblDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDescription.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescription.Location = New System.Drawing.Point(38, 121)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(363, 119)
        Me.lblDescription.TabIndex = 6
        '
        'ctlPane_CodingTools_StandardParameters
        '
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.Image)
        Me.Controls.Add(Me.btnDefault)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtFormat)
        Me.Controls.Add(Me.cmbStdParameters)
        Me.Controls.Add(Me.Label4)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CodingTools_StandardParameters"
        Me.Size = New System.Drawing.Size(422, 409)
        CType(Me.Image, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
