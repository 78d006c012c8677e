<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPane_CH_Results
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
        Me.lblCodeAnalyzer = New System.Windows.Forms.Label()
        Me.chkEnablePotentialProblems = New System.Windows.Forms.CheckBox()
        Me.chkEnableCodingStandards = New System.Windows.Forms.CheckBox()
        Me.chkEnableCodeOptimization = New System.Windows.Forms.CheckBox()
        Me.chkEnableCodeComplexity = New System.Windows.Forms.CheckBox()
        Me.chkEnableUnusedCode = New System.Windows.Forms.CheckBox()
        Me.lblFindReplace = New System.Windows.Forms.Label()
        Me.chkExtendedFind1 = New System.Windows.Forms.CheckBox()
        Me.lblFindReferences = New System.Windows.Forms.Label()
        Me.chkFindRefs = New System.Windows.Forms.CheckBox()
        Me.lblReviewStrings = New System.Windows.Forms.Label()
        Me.chkRevSrings = New System.Windows.Forms.CheckBox()
        Me.chkSpellChecker = New System.Windows.Forms.CheckBox()
        Me.lblSpellChecker = New System.Windows.Forms.Label()
        Me.chkExtendedFind2 = New System.Windows.Forms.CheckBox()
        Me.lblFindBookmarks = New System.Windows.Forms.Label()
        Me.chkEnableBookmarks = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'lblCodeAnalyzer
        '
        Me.lblCodeAnalyzer.AutoSize = True
        Me.lblCodeAnalyzer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCodeAnalyzer.Location = New System.Drawing.Point(12, 9)
        Me.lblCodeAnalyzer.Name = "lblCodeAnalyzer"
        Me.lblCodeAnalyzer.Size = New System.Drawing.Size(88, 13)
        Me.lblCodeAnalyzer.TabIndex = 0
        Me.lblCodeAnalyzer.Text = "&Code Analyzer"
        '
        'chkEnablePotentialProblems
        '
        Me.chkEnablePotentialProblems.AutoSize = True
        Me.chkEnablePotentialProblems.Location = New System.Drawing.Point(28, 120)
        Me.chkEnablePotentialProblems.Name = "chkEnablePotentialProblems"
        Me.chkEnablePotentialProblems.Size = New System.Drawing.Size(319, 17)
        Me.chkEnablePotentialProblems.TabIndex = 5
        Me.chkEnablePotentialProblems.Text = "&Enable potential problems analysis results highlighting in code"
        Me.chkEnablePotentialProblems.UseVisualStyleBackColor = True
        '
        'chkEnableCodingStandards
        '
        Me.chkEnableCodingStandards.AutoSize = True
        Me.chkEnableCodingStandards.Location = New System.Drawing.Point(28, 97)
        Me.chkEnableCodingStandards.Name = "chkEnableCodingStandards"
        Me.chkEnableCodingStandards.Size = New System.Drawing.Size(313, 17)
        Me.chkEnableCodingStandards.TabIndex = 4
        Me.chkEnableCodingStandards.Text = "E&nable coding standards analysis results highlighting in code"
        Me.chkEnableCodingStandards.UseVisualStyleBackColor = True
        '
        'chkEnableCodeOptimization
        '
        Me.chkEnableCodeOptimization.AutoSize = True
        Me.chkEnableCodeOptimization.Location = New System.Drawing.Point(28, 74)
        Me.chkEnableCodeOptimization.Name = "chkEnableCodeOptimization"
        Me.chkEnableCodeOptimization.Size = New System.Drawing.Size(314, 17)
        Me.chkEnableCodeOptimization.TabIndex = 3
        Me.chkEnableCodeOptimization.Text = "En&able code optimization analysis results highlighting in code"
        Me.chkEnableCodeOptimization.UseVisualStyleBackColor = True
        '
        'chkEnableCodeComplexity
        '
        Me.chkEnableCodeComplexity.AutoSize = True
        Me.chkEnableCodeComplexity.Location = New System.Drawing.Point(28, 51)
        Me.chkEnableCodeComplexity.Name = "chkEnableCodeComplexity"
        Me.chkEnableCodeComplexity.Size = New System.Drawing.Size(308, 17)
        Me.chkEnableCodeComplexity.TabIndex = 2
        Me.chkEnableCodeComplexity.Text = "Ena&ble code complexity analysis results highlighting in code"
        Me.chkEnableCodeComplexity.UseVisualStyleBackColor = True
        '
        'chkEnableUnusedCode
        '
        Me.chkEnableUnusedCode.AutoSize = True
        Me.chkEnableUnusedCode.Location = New System.Drawing.Point(28, 28)
        Me.chkEnableUnusedCode.Name = "chkEnableUnusedCode"
        Me.chkEnableUnusedCode.Size = New System.Drawing.Size(327, 17)
        Me.chkEnableUnusedCode.TabIndex = 1
        Me.chkEnableUnusedCode.Text = "Enab&le unused (dead) code analysis results highlighting in code"
        Me.chkEnableUnusedCode.UseVisualStyleBackColor = True
        '
        'lblFindReplace
        '
        Me.lblFindReplace.AutoSize = True
        Me.lblFindReplace.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFindReplace.Location = New System.Drawing.Point(12, 196)
        Me.lblFindReplace.Name = "lblFindReplace"
        Me.lblFindReplace.Size = New System.Drawing.Size(102, 13)
        Me.lblFindReplace.TabIndex = 8
        Me.lblFindReplace.Text = "&Find and Replace"
        '
        'chkExtendedFind1
        '
        Me.chkExtendedFind1.AutoSize = True
        Me.chkExtendedFind1.Location = New System.Drawing.Point(28, 214)
        Me.chkExtendedFind1.Name = "chkExtendedFind1"
        Me.chkExtendedFind1.Size = New System.Drawing.Size(248, 17)
        Me.chkExtendedFind1.TabIndex = 9
        Me.chkExtendedFind1.Text = "Enable &results highlighting in code from pane 1"
        Me.chkExtendedFind1.UseVisualStyleBackColor = True
        '
        'lblFindReferences
        '
        Me.lblFindReferences.AutoSize = True
        Me.lblFindReferences.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFindReferences.Location = New System.Drawing.Point(12, 265)
        Me.lblFindReferences.Name = "lblFindReferences"
        Me.lblFindReferences.Size = New System.Drawing.Size(97, 13)
        Me.lblFindReferences.TabIndex = 11
        Me.lblFindReferences.Text = "F&ind References"
        '
        'chkFindRefs
        '
        Me.chkFindRefs.AutoSize = True
        Me.chkFindRefs.Location = New System.Drawing.Point(28, 283)
        Me.chkFindRefs.Name = "chkFindRefs"
        Me.chkFindRefs.Size = New System.Drawing.Size(187, 17)
        Me.chkFindRefs.TabIndex = 12
        Me.chkFindRefs.Text = "Enable re&sults highlighting in code"
        Me.chkFindRefs.UseVisualStyleBackColor = True
        '
        'lblReviewStrings
        '
        Me.lblReviewStrings.AutoSize = True
        Me.lblReviewStrings.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReviewStrings.Location = New System.Drawing.Point(12, 311)
        Me.lblReviewStrings.Name = "lblReviewStrings"
        Me.lblReviewStrings.Size = New System.Drawing.Size(91, 13)
        Me.lblReviewStrings.TabIndex = 13
        Me.lblReviewStrings.Text = "S&trings Review"
        '
        'chkRevSrings
        '
        Me.chkRevSrings.AutoSize = True
        Me.chkRevSrings.Location = New System.Drawing.Point(28, 329)
        Me.chkRevSrings.Name = "chkRevSrings"
        Me.chkRevSrings.Size = New System.Drawing.Size(187, 17)
        Me.chkRevSrings.TabIndex = 14
        Me.chkRevSrings.Text = "Enable res&ults highlighting in code"
        Me.chkRevSrings.UseVisualStyleBackColor = True
        '
        'chkSpellChecker
        '
        Me.chkSpellChecker.AutoSize = True
        Me.chkSpellChecker.Location = New System.Drawing.Point(28, 375)
        Me.chkSpellChecker.Name = "chkSpellChecker"
        Me.chkSpellChecker.Size = New System.Drawing.Size(187, 17)
        Me.chkSpellChecker.TabIndex = 16
        Me.chkSpellChecker.Text = "Enable results &highlighting in code"
        Me.chkSpellChecker.UseVisualStyleBackColor = True
        '
        'lblSpellChecker
        '
        Me.lblSpellChecker.AutoSize = True
        Me.lblSpellChecker.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSpellChecker.Location = New System.Drawing.Point(12, 357)
        Me.lblSpellChecker.Name = "lblSpellChecker"
        Me.lblSpellChecker.Size = New System.Drawing.Size(83, 13)
        Me.lblSpellChecker.TabIndex = 15
        Me.lblSpellChecker.Text = "S&pell Checker"
        '
        'chkExtendedFind2
        '
        Me.chkExtendedFind2.AutoSize = True
        Me.chkExtendedFind2.Location = New System.Drawing.Point(28, 237)
        Me.chkExtendedFind2.Name = "chkExtendedFind2"
        Me.chkExtendedFind2.Size = New System.Drawing.Size(248, 17)
        Me.chkExtendedFind2.TabIndex = 10
        Me.chkExtendedFind2.Text = "Enable results hi&ghlighting in code from pane 2"
        Me.chkExtendedFind2.UseVisualStyleBackColor = True
        '
        'lblFindBookmarks
        '
        Me.lblFindBookmarks.AutoSize = True
        Me.lblFindBookmarks.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFindBookmarks.Location = New System.Drawing.Point(12, 150)
        Me.lblFindBookmarks.Name = "lblFindBookmarks"
        Me.lblFindBookmarks.Size = New System.Drawing.Size(97, 13)
        Me.lblFindBookmarks.TabIndex = 6
        Me.lblFindBookmarks.Text = "Fin&d Bookmarks"
        '
        'chkEnableBookmarks
        '
        Me.chkEnableBookmarks.AutoSize = True
        Me.chkEnableBookmarks.Location = New System.Drawing.Point(28, 168)
        Me.chkEnableBookmarks.Name = "chkEnableBookmarks"
        Me.chkEnableBookmarks.Size = New System.Drawing.Size(187, 17)
        Me.chkEnableBookmarks.TabIndex = 7
        Me.chkEnableBookmarks.Text = "Enable results highlighting in c&ode"
        Me.chkEnableBookmarks.UseVisualStyleBackColor = True
        '
        'ctlPane_CH_Results
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkEnableBookmarks)
        Me.Controls.Add(Me.lblFindBookmarks)
        Me.Controls.Add(Me.chkExtendedFind2)
        Me.Controls.Add(Me.lblSpellChecker)
        Me.Controls.Add(Me.chkSpellChecker)
        Me.Controls.Add(Me.chkRevSrings)
        Me.Controls.Add(Me.lblReviewStrings)
        Me.Controls.Add(Me.chkFindRefs)
        Me.Controls.Add(Me.lblFindReferences)
        Me.Controls.Add(Me.chkExtendedFind1)
        Me.Controls.Add(Me.lblFindReplace)
        Me.Controls.Add(Me.chkEnablePotentialProblems)
        Me.Controls.Add(Me.chkEnableCodingStandards)
        Me.Controls.Add(Me.chkEnableCodeOptimization)
        Me.Controls.Add(Me.chkEnableCodeComplexity)
        Me.Controls.Add(Me.chkEnableUnusedCode)
        Me.Controls.Add(Me.lblCodeAnalyzer)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ctlPane_CH_Results"
        Me.Size = New System.Drawing.Size(422, 409)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCodeAnalyzer As System.Windows.Forms.Label
    Friend WithEvents chkEnablePotentialProblems As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableCodingStandards As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableCodeOptimization As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableCodeComplexity As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnableUnusedCode As System.Windows.Forms.CheckBox
    Friend WithEvents lblFindReplace As System.Windows.Forms.Label
    Friend WithEvents chkExtendedFind1 As System.Windows.Forms.CheckBox
    Friend WithEvents lblFindReferences As System.Windows.Forms.Label
    Friend WithEvents chkFindRefs As System.Windows.Forms.CheckBox
    Friend WithEvents lblReviewStrings As System.Windows.Forms.Label
    Friend WithEvents chkRevSrings As System.Windows.Forms.CheckBox
    Friend WithEvents chkSpellChecker As System.Windows.Forms.CheckBox
    Friend WithEvents lblSpellChecker As System.Windows.Forms.Label
    Friend WithEvents chkExtendedFind2 As System.Windows.Forms.CheckBox
    Friend WithEvents lblFindBookmarks As System.Windows.Forms.Label
    Friend WithEvents chkEnableBookmarks As System.Windows.Forms.CheckBox

End Class
