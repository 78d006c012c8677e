Partial Class ctlPane_SolutionExplorer_ResultPanes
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
        Me.lblLabel1 = New System.Windows.Forms.Label
        Me.optDClick1 = New System.Windows.Forms.RadioButton
        Me.optDClick2 = New System.Windows.Forms.RadioButton
        Me.lblLabel2 = New System.Windows.Forms.Label
        Me.lblLabel3 = New System.Windows.Forms.Label
        Me.txtMax = New System.Windows.Forms.TextBox
        Me.lblNumberOf = New System.Windows.Forms.Label
        Me.txtMaxVisible = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkBesidesCode = New System.Windows.Forms.CheckBox
        Me.chkShowWarning = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lblLabel1
        '
        Me.lblLabel1.Location = New System.Drawing.Point(12, 9)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(404, 15)
        Me.lblLabel1.TabIndex = 0
        Me.lblLabel1.Text = "D&efault behavior on History / Node Search / Workbench item double-click:"
        '
        'optDClick1
        '
        Me.optDClick1.Location = New System.Drawing.Point(25, 28)
        Me.optDClick1.Name = "optDClick1"
        Me.optDClick1.Size = New System.Drawing.Size(232, 24)
        Me.optDClick1.TabIndex = 1
        Me.optDClick1.Text = "Open the code/&designer window"
        '
        'optDClick2
        '
        Me.optDClick2.Location = New System.Drawing.Point(25, 49)
        Me.optDClick2.Name = "optDClick2"
        Me.optDClick2.Size = New System.Drawing.Size(297, 24)
        Me.optDClick2.TabIndex = 2
        Me.optDClick2.Text = "Find the &correspondent node in Code Explorer tree"
        '
        'lblLabel2
        '
        Me.lblLabel2.Location = New System.Drawing.Point(12, 81)
        Me.lblLabel2.Name = "lblLabel2"
        Me.lblLabel2.Size = New System.Drawing.Size(220, 13)
        Me.lblLabel2.TabIndex = 3
        Me.lblLabel2.Text = "History &pane height (in line count):"
        '
        'lblLabel3
        '
        Me.lblLabel3.Location = New System.Drawing.Point(240, 81)
        Me.lblLabel3.Name = "lblLabel3"
        Me.lblLabel3.Size = New System.Drawing.Size(43, 13)
        Me.lblLabel3.TabIndex = 5
        Me.lblLabel3.Text = "(2 - 20)"
        '
        'txtMax
        '
        Me.txtMax.Location = New System.Drawing.Point(200, 78)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(29, 21)
        Me.txtMax.TabIndex = 4
        Me.txtMax.Text = ""
        Me.txtMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblNumberOf
        '
        Me.lblNumberOf.Location = New System.Drawing.Point(12, 107)
        Me.lblNumberOf.Name = "lblNumberOf"
        Me.lblNumberOf.Size = New System.Drawing.Size(132, 21)
        Me.lblNumberOf.TabIndex = 6
        Me.lblNumberOf.Text = "&History pane item count:"
        '
        'txtMaxVisible
        '
        Me.txtMaxVisible.Location = New System.Drawing.Point(144, 104)
        Me.txtMaxVisible.Name = "txtMaxVisible"
        Me.txtMaxVisible.Size = New System.Drawing.Size(29, 21)
        Me.txtMaxVisible.TabIndex = 7
        Me.txtMaxVisible.Text = ""
        Me.txtMaxVisible.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(184, 107)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "(2 - 100)"
        '
        'chkBesidesCode
        '
        Me.chkBesidesCode.Location = New System.Drawing.Point(12, 144)
        Me.chkBesidesCode.Name = "chkBesidesCode"
        Me.chkBesidesCode.Size = New System.Drawing.Size(352, 24)
        Me.chkBesidesCode.TabIndex = 9
        Me.chkBesidesCode.Text = "&Besides code elements, also add project items to the history"
        '
        'chkShowWarning
        '
        Me.chkShowWarning.Location = New System.Drawing.Point(12, 170)
        Me.chkShowWarning.Name = "chkShowWarning"
        Me.chkShowWarning.Size = New System.Drawing.Size(320, 24)
        Me.chkShowWarning.TabIndex = 10
        Me.chkShowWarning.Text = "&Show warning messages when *.csi files are read-only"
        '
        'ctlPane_SolutionExplorer_ResultPanes
        '
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkShowWarning, Me.chkBesidesCode, Me.txtMaxVisible, Me.Label1, Me.lblNumberOf, Me.txtMax, Me.lblLabel3, Me.lblLabel2, Me.optDClick2, Me.optDClick1, Me.lblLabel1})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_SolutionExplorer_ResultPanes"
        Me.Size = New System.Drawing.Size(422, 348)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optDClick1 As System.Windows.Forms.RadioButton
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents optDClick2 As System.Windows.Forms.RadioButton
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents lblNumberOf As System.Windows.Forms.Label
    Friend WithEvents lblLabel2 As System.Windows.Forms.Label
    Friend WithEvents txtMaxVisible As System.Windows.Forms.TextBox
    Friend WithEvents chkBesidesCode As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowWarning As System.Windows.Forms.CheckBox
    Friend WithEvents lblLabel3 As System.Windows.Forms.Label
End Class
