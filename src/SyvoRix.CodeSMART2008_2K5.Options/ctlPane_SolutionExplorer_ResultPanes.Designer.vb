<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ctlPane_SolutionExplorer_ResultPanes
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
        Me.lblLabel1 = New System.Windows.Forms.Label
        Me.optDClick1 = New System.Windows.Forms.RadioButton
        Me.optDClick2 = New System.Windows.Forms.RadioButton
        Me.lblMax = New System.Windows.Forms.Label
        Me.txtMax = New System.Windows.Forms.TextBox
        Me.lblNumberOf = New System.Windows.Forms.Label
        Me.txtMaxVisible = New System.Windows.Forms.TextBox
        Me.chkBesidesCode = New System.Windows.Forms.CheckBox
        Me.chkShowWarning = New System.Windows.Forms.CheckBox
        Me.lblLabel4 = New System.Windows.Forms.Label
        Me.chkOnDblClick = New System.Windows.Forms.CheckBox
        Me.chkOnResPane = New System.Windows.Forms.CheckBox
        Me.chkOnEdit = New System.Windows.Forms.CheckBox
        Me.chkOnView = New System.Windows.Forms.CheckBox
        Me.txtOnView = New System.Windows.Forms.TextBox
        Me.lblOnView = New System.Windows.Forms.Label
        Me.chkWbNs = New System.Windows.Forms.CheckBox
        Me.chkMarkOnlyOfCurrFile = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lblLabel1
        '
        Me.lblLabel1.AutoSize = True
        Me.lblLabel1.Location = New System.Drawing.Point(12, 9)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(359, 13)
        Me.lblLabel1.TabIndex = 0
        Me.lblLabel1.Text = "&Default behavior on History / Node Search / Workbench item double-click:"
        '
        'optDClick1
        '
        Me.optDClick1.AutoSize = True
        Me.optDClick1.Location = New System.Drawing.Point(25, 28)
        Me.optDClick1.Name = "optDClick1"
        Me.optDClick1.Size = New System.Drawing.Size(180, 17)
        Me.optDClick1.TabIndex = 1
        Me.optDClick1.TabStop = True
        Me.optDClick1.Text = "Open the code/designer &window"
        Me.optDClick1.UseVisualStyleBackColor = True
        '
        'optDClick2
        '
        Me.optDClick2.AutoSize = True
        Me.optDClick2.Location = New System.Drawing.Point(25, 48)
        Me.optDClick2.Name = "optDClick2"
        Me.optDClick2.Size = New System.Drawing.Size(269, 17)
        Me.optDClick2.TabIndex = 2
        Me.optDClick2.TabStop = True
        Me.optDClick2.Text = "&Find the correspondent node in Code Explorer tree"
        Me.optDClick2.UseVisualStyleBackColor = True
        '
        'lblMax
        '
        Me.lblMax.AutoSize = True
        Me.lblMax.Location = New System.Drawing.Point(250, 224)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(122, 13)
        Me.lblMax.TabIndex = 13
        Me.lblMax.Text = "of which &visible (2 - 20):"
        '
        'txtMax
        '
        Me.txtMax.Location = New System.Drawing.Point(372, 221)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(29, 21)
        Me.txtMax.TabIndex = 14
        Me.txtMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblNumberOf
        '
        Me.lblNumberOf.AutoSize = True
        Me.lblNumberOf.Location = New System.Drawing.Point(12, 224)
        Me.lblNumberOf.Name = "lblNumberOf"
        Me.lblNumberOf.Size = New System.Drawing.Size(200, 13)
        Me.lblNumberOf.TabIndex = 11
        Me.lblNumberOf.Text = "History pane items &total count (2 - 100):"
        '
        'txtMaxVisible
        '
        Me.txtMaxVisible.Location = New System.Drawing.Point(212, 221)
        Me.txtMaxVisible.Name = "txtMaxVisible"
        Me.txtMaxVisible.Size = New System.Drawing.Size(29, 21)
        Me.txtMaxVisible.TabIndex = 12
        Me.txtMaxVisible.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkBesidesCode
        '
        Me.chkBesidesCode.AutoSize = True
        Me.chkBesidesCode.Location = New System.Drawing.Point(15, 282)
        Me.chkBesidesCode.Name = "chkBesidesCode"
        Me.chkBesidesCode.Size = New System.Drawing.Size(314, 17)
        Me.chkBesidesCode.TabIndex = 16
        Me.chkBesidesCode.Text = "&Besides code elements, also add project items to the history"
        Me.chkBesidesCode.UseVisualStyleBackColor = True
        '
        'chkShowWarning
        '
        Me.chkShowWarning.AutoSize = True
        Me.chkShowWarning.Location = New System.Drawing.Point(15, 305)
        Me.chkShowWarning.Name = "chkShowWarning"
        Me.chkShowWarning.Size = New System.Drawing.Size(287, 17)
        Me.chkShowWarning.TabIndex = 17
        Me.chkShowWarning.Text = "&Show warning messages when *.csi files are read-only"
        Me.chkShowWarning.UseVisualStyleBackColor = True
        '
        'lblLabel4
        '
        Me.lblLabel4.AutoSize = True
        Me.lblLabel4.Location = New System.Drawing.Point(12, 78)
        Me.lblLabel4.Name = "lblLabel4"
        Me.lblLabel4.Size = New System.Drawing.Size(371, 13)
        Me.lblLabel4.TabIndex = 3
        Me.lblLabel4.Text = "&As you work, new history items will be recorded as a result of these events:"
        '
        'chkOnDblClick
        '
        Me.chkOnDblClick.AutoSize = True
        Me.chkOnDblClick.Location = New System.Drawing.Point(25, 100)
        Me.chkOnDblClick.Name = "chkOnDblClick"
        Me.chkOnDblClick.Size = New System.Drawing.Size(302, 17)
        Me.chkOnDblClick.TabIndex = 4
        Me.chkOnDblClick.Text = "Code Explorer navigation (node double-click/open in tree)"
        Me.chkOnDblClick.UseVisualStyleBackColor = True
        '
        'chkOnResPane
        '
        Me.chkOnResPane.AutoSize = True
        Me.chkOnResPane.Location = New System.Drawing.Point(25, 144)
        Me.chkOnResPane.Name = "chkOnResPane"
        Me.chkOnResPane.Size = New System.Drawing.Size(381, 17)
        Me.chkOnResPane.TabIndex = 6
        Me.chkOnResPane.Text = "Result panes navigation (double-click in CodeSMART result pane windows)"
        Me.chkOnResPane.UseVisualStyleBackColor = True
        '
        'chkOnEdit
        '
        Me.chkOnEdit.AutoSize = True
        Me.chkOnEdit.Location = New System.Drawing.Point(25, 166)
        Me.chkOnEdit.Name = "chkOnEdit"
        Me.chkOnEdit.Size = New System.Drawing.Size(86, 17)
        Me.chkOnEdit.TabIndex = 7
        Me.chkOnEdit.Text = "Code editing"
        Me.chkOnEdit.UseVisualStyleBackColor = True
        '
        'chkOnView
        '
        Me.chkOnView.AutoSize = True
        Me.chkOnView.Location = New System.Drawing.Point(25, 188)
        Me.chkOnView.Name = "chkOnView"
        Me.chkOnView.Size = New System.Drawing.Size(221, 17)
        Me.chkOnView.TabIndex = 8
        Me.chkOnView.Text = "When viewing a code element more than"
        Me.chkOnView.UseVisualStyleBackColor = True
        '
        'txtOnView
        '
        Me.txtOnView.Location = New System.Drawing.Point(245, 186)
        Me.txtOnView.Name = "txtOnView"
        Me.txtOnView.Size = New System.Drawing.Size(29, 21)
        Me.txtOnView.TabIndex = 9
        Me.txtOnView.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblOnView
        '
        Me.lblOnView.AutoSize = True
        Me.lblOnView.Location = New System.Drawing.Point(282, 189)
        Me.lblOnView.Name = "lblOnView"
        Me.lblOnView.Size = New System.Drawing.Size(85, 13)
        Me.lblOnView.TabIndex = 10
        Me.lblOnView.Text = "seconds (3 - 30)"
        '
        'chkWbNs
        '
        Me.chkWbNs.AutoSize = True
        Me.chkWbNs.Location = New System.Drawing.Point(25, 122)
        Me.chkWbNs.Name = "chkWbNs"
        Me.chkWbNs.Size = New System.Drawing.Size(339, 17)
        Me.chkWbNs.TabIndex = 5
        Me.chkWbNs.Text = "Workbench and Node Search panes navigation (item double-click)"
        Me.chkWbNs.UseVisualStyleBackColor = True
        '
        'chkMarkOnlyOfCurrFile
        '
        Me.chkMarkOnlyOfCurrFile.AutoSize = True
        Me.chkMarkOnlyOfCurrFile.Location = New System.Drawing.Point(15, 259)
        Me.chkMarkOnlyOfCurrFile.Name = "chkMarkOnlyOfCurrFile"
        Me.chkMarkOnlyOfCurrFile.Size = New System.Drawing.Size(382, 17)
        Me.chkMarkOnlyOfCurrFile.TabIndex = 15
        Me.chkMarkOnlyOfCurrFile.Text = "&Emphasize only History items that belong to the currently active document"
        Me.chkMarkOnlyOfCurrFile.UseVisualStyleBackColor = True
        '
        'ctlPane_SolutionExplorer_ResultPanes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkMarkOnlyOfCurrFile)
        Me.Controls.Add(Me.chkWbNs)
        Me.Controls.Add(Me.lblOnView)
        Me.Controls.Add(Me.txtOnView)
        Me.Controls.Add(Me.chkOnView)
        Me.Controls.Add(Me.chkOnEdit)
        Me.Controls.Add(Me.chkOnResPane)
        Me.Controls.Add(Me.chkOnDblClick)
        Me.Controls.Add(Me.lblLabel4)
        Me.Controls.Add(Me.chkShowWarning)
        Me.Controls.Add(Me.chkBesidesCode)
        Me.Controls.Add(Me.txtMaxVisible)
        Me.Controls.Add(Me.lblNumberOf)
        Me.Controls.Add(Me.txtMax)
        Me.Controls.Add(Me.lblMax)
        Me.Controls.Add(Me.optDClick2)
        Me.Controls.Add(Me.optDClick1)
        Me.Controls.Add(Me.lblLabel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_SolutionExplorer_ResultPanes"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblLabel1 As System.Windows.Forms.Label
    Friend WithEvents optDClick1 As System.Windows.Forms.RadioButton
    Friend WithEvents optDClick2 As System.Windows.Forms.RadioButton
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents lblNumberOf As System.Windows.Forms.Label
    Friend WithEvents txtMaxVisible As System.Windows.Forms.TextBox
    Friend WithEvents chkBesidesCode As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowWarning As System.Windows.Forms.CheckBox
    Friend WithEvents lblLabel4 As System.Windows.Forms.Label
    Friend WithEvents chkOnDblClick As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnResPane As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnEdit As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnView As System.Windows.Forms.CheckBox
    Friend WithEvents txtOnView As System.Windows.Forms.TextBox
    Friend WithEvents lblOnView As System.Windows.Forms.Label
    Friend WithEvents chkWbNs As System.Windows.Forms.CheckBox
    Friend WithEvents chkMarkOnlyOfCurrFile As System.Windows.Forms.CheckBox

End Class
