<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FOptions))
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.frameTitle = New System.Windows.Forms.GroupBox
        Me.lblHint = New System.Windows.Forms.Label
        Me.lblStatic = New System.Windows.Forms.Label
        Me.lblExplanation = New System.Windows.Forms.Label
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.tvwSearch = New System.Windows.Forms.TreeView
        Me.pnlControls = New System.Windows.Forms.Panel
        Me.CtlPane_About_FV1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_About_FV
        Me.CtlPane_General_Update1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_General_Update
        Me.ctlPane_Interface_Font1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Interface_Font
        Me.ctlPane_DesignerExplorer_Settings1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_DesignerExplorer_Settings
        Me.CtlPane_DesignerTools_NewControl1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_DesignerTools_NewControl
        Me.ctlPane_SolutionExplorer_Filter1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SolutionExplorer_Filter
        Me.ctlPane_ExtendedFind_Color1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_ExtendedFind_Color
        Me.ctlPane_TFS_Lockup1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_TFS_Lockup
        Me.ctlPane_Tips_Properties1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Tips_Properties
        Me.ctlPane_SolutionExplorer_View1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SolutionExplorer_View
        Me.ctlPane_DA_Settings1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_DA_Settings
        Me.CtlPane_CodingTools_StandardParameters1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CodingTools_StandardParameters
        Me.ctlPane_Naming_Standards1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Naming_Standards
        Me.CtlPane_CommentingTools_XMLComments1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CommentingTools_XMLComments
        Me.CtlPane_General_ErrorReporting1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_General_ErrorReporting
        Me.CtlPane_SolutionExplorer_Behavior1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SolutionExplorer_Behavior
        Me.CtlPane_SolutionExplorer_Sorting1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SolutionExplorer_Sorting
        Me.CtlPane_CommentingTools_StandardComments1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CommentingTools_StandardComments
        Me.CtlPane_SP_Settings1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SP_Settings
        Me.CtlPane_General_CodeDB1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_General_CodeDB
        Me.CtlPane_SP_Paths1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SP_Paths
        Me.CtlPane_SP_Languages1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SP_Languages
        Me.CtlPane_General_ID1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_General_ID
        Me.ctlPane_ExceptionH_Settings1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_ExceptionH_Settings
        Me.ctlPane_CVA_Features1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CVA_Features
        Me.ctlPane_CVA_Availability1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CVA_Availability
        Me.ctlPane_CodingTools_AutoBrackets1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CodingTools_AutoBrackets
        Me.CtlPane_CodingTools_TextSuggest1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CodingTools_TextSuggest
        Me.CtlPane_CodingTools_AutoText1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CodingTools_AutoText
        Me.CtlPane_General_Offline1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_General_Offline
        Me.CtlPane_About_LD1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_About_LD
        Me.ctlPane_Interface_DialogPos1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Interface_DialogPos
        Me.ctlPane_Tips_Delay1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Tips_Delay
        Me.ctlPane_Tips_Status1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Tips_Status
        Me.CtlPane_Interface_Toolbar1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Interface_Toolbar
        Me.ctlPane_Interface_ToolWindowRestore1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Interface_ToolWindowRestore
        Me.ctlPane_SolutionExplorer_ResultPanes1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SolutionExplorer_ResultPanes
        Me.CtlPane_Interface_Messages1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Interface_Messages
        Me.CtlPane_Keyboard_Shortcuts1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Keyboard_Shortcuts
        Me.ctlPane_CA_Settings1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CA_Settings
        Me.ctlPane_CH_TypeName1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CH_TypeName
        Me.ctlPane_CH_Results1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CH_Results
        Me.ctlPane_CH_Colors1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CH_Colors
        Me.picAttention = New System.Windows.Forms.PictureBox
        Me.lblAttention = New System.Windows.Forms.Label
        Me.lblNodeSearch1 = New System.Windows.Forms.Label
        Me.ctlOptionsSelector1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlOptionsSelector
        Me.ctlShape2 = New SyvoRix.CodeSMART2008_2K5.Options.ctlShape
        Me.ctlShape1 = New SyvoRix.CodeSMART2008_2K5.Options.ctlShape
        Me.ctlShape3 = New SyvoRix.CodeSMART2008_2K5.Options.ctlShape
        Me.frameTitle.SuspendLayout()
        Me.pnlControls.SuspendLayout()
        CType(Me.picAttention, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.Location = New System.Drawing.Point(458, 486)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(66, 23)
        Me.cmdOK.TabIndex = 53
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(529, 486)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(66, 23)
        Me.cmdCancel.TabIndex = 54
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(7, 486)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(66, 23)
        Me.cmdHelp.TabIndex = 51
        Me.cmdHelp.Text = "&Help"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 475)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(609, 5)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.Label1.Location = New System.Drawing.Point(180, 69)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(226, 13)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Please select a more specific category."
        '
        'frameTitle
        '
        Me.frameTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frameTitle.BackColor = System.Drawing.SystemColors.Window
        Me.frameTitle.Controls.Add(Me.lblHint)
        Me.frameTitle.Controls.Add(Me.lblStatic)
        Me.frameTitle.Controls.Add(Me.lblExplanation)
        Me.frameTitle.Location = New System.Drawing.Point(-3, -8)
        Me.frameTitle.Name = "frameTitle"
        Me.frameTitle.Size = New System.Drawing.Size(608, 60)
        Me.frameTitle.TabIndex = 2
        Me.frameTitle.TabStop = False
        '
        'lblHint
        '
        Me.lblHint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHint.Location = New System.Drawing.Point(41, 29)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(559, 26)
        Me.lblHint.TabIndex = 2
        Me.lblHint.Text = "The location of the 'Team.mdb' database file, which contains team shareable setti" & _
            "ngs and data. The path is set by default to the CodeSMART installation directory" & _
            ", where the file initially resides."
        '
        'lblStatic
        '
        Me.lblStatic.AutoSize = True
        Me.lblStatic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatic.Location = New System.Drawing.Point(10, 29)
        Me.lblStatic.Name = "lblStatic"
        Me.lblStatic.Size = New System.Drawing.Size(33, 13)
        Me.lblStatic.TabIndex = 1
        Me.lblStatic.Text = "Hint:"
        '
        'lblExplanation
        '
        Me.lblExplanation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblExplanation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExplanation.Location = New System.Drawing.Point(10, 12)
        Me.lblExplanation.Name = "lblExplanation"
        Me.lblExplanation.Size = New System.Drawing.Size(582, 13)
        Me.lblExplanation.TabIndex = 0
        Me.lblExplanation.Text = "General"
        '
        'txtSearch
        '
        Me.txtSearch.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSearch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearch.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSearch.Location = New System.Drawing.Point(10, 62)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(152, 14)
        Me.txtSearch.TabIndex = 3
        '
        'tvwSearch
        '
        Me.tvwSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvwSearch.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvwSearch.Enabled = False
        Me.tvwSearch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwSearch.HideSelection = False
        Me.tvwSearch.Location = New System.Drawing.Point(9, 86)
        Me.tvwSearch.Name = "tvwSearch"
        Me.tvwSearch.ShowPlusMinus = False
        Me.tvwSearch.ShowRootLines = False
        Me.tvwSearch.Size = New System.Drawing.Size(155, 383)
        Me.tvwSearch.TabIndex = 5
        Me.tvwSearch.Visible = False
        '
        'pnlControls
        '
        Me.pnlControls.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlControls.Controls.Add(Me.CtlPane_About_FV1)
        Me.pnlControls.Controls.Add(Me.CtlPane_General_Update1)
        Me.pnlControls.Controls.Add(Me.ctlPane_Interface_Font1)
        Me.pnlControls.Controls.Add(Me.ctlPane_DesignerExplorer_Settings1)
        Me.pnlControls.Controls.Add(Me.CtlPane_DesignerTools_NewControl1)
        Me.pnlControls.Controls.Add(Me.ctlPane_SolutionExplorer_Filter1)
        Me.pnlControls.Controls.Add(Me.ctlPane_ExtendedFind_Color1)
        Me.pnlControls.Controls.Add(Me.ctlPane_TFS_Lockup1)
        Me.pnlControls.Controls.Add(Me.ctlPane_Tips_Properties1)
        Me.pnlControls.Controls.Add(Me.ctlPane_SolutionExplorer_View1)
        Me.pnlControls.Controls.Add(Me.ctlPane_DA_Settings1)
        Me.pnlControls.Controls.Add(Me.CtlPane_CodingTools_StandardParameters1)
        Me.pnlControls.Controls.Add(Me.ctlPane_Naming_Standards1)
        Me.pnlControls.Controls.Add(Me.CtlPane_CommentingTools_XMLComments1)
        Me.pnlControls.Controls.Add(Me.CtlPane_General_ErrorReporting1)
        Me.pnlControls.Controls.Add(Me.CtlPane_SolutionExplorer_Behavior1)
        Me.pnlControls.Controls.Add(Me.CtlPane_SolutionExplorer_Sorting1)
        Me.pnlControls.Controls.Add(Me.CtlPane_CommentingTools_StandardComments1)
        Me.pnlControls.Controls.Add(Me.CtlPane_SP_Settings1)
        Me.pnlControls.Controls.Add(Me.CtlPane_General_CodeDB1)
        Me.pnlControls.Controls.Add(Me.CtlPane_SP_Paths1)
        Me.pnlControls.Controls.Add(Me.CtlPane_SP_Languages1)
        Me.pnlControls.Controls.Add(Me.CtlPane_General_ID1)
        Me.pnlControls.Controls.Add(Me.ctlPane_ExceptionH_Settings1)
        Me.pnlControls.Controls.Add(Me.ctlPane_CVA_Features1)
        Me.pnlControls.Controls.Add(Me.ctlPane_CVA_Availability1)
        Me.pnlControls.Controls.Add(Me.ctlPane_CodingTools_AutoBrackets1)
        Me.pnlControls.Controls.Add(Me.CtlPane_CodingTools_TextSuggest1)
        Me.pnlControls.Controls.Add(Me.CtlPane_CodingTools_AutoText1)
        Me.pnlControls.Controls.Add(Me.CtlPane_General_Offline1)
        Me.pnlControls.Controls.Add(Me.CtlPane_About_LD1)
        Me.pnlControls.Controls.Add(Me.ctlPane_Interface_DialogPos1)
        Me.pnlControls.Controls.Add(Me.ctlPane_Tips_Delay1)
        Me.pnlControls.Controls.Add(Me.ctlPane_Tips_Status1)
        Me.pnlControls.Controls.Add(Me.CtlPane_Interface_Toolbar1)
        Me.pnlControls.Controls.Add(Me.ctlPane_Interface_ToolWindowRestore1)
        Me.pnlControls.Controls.Add(Me.ctlPane_SolutionExplorer_ResultPanes1)
        Me.pnlControls.Controls.Add(Me.CtlPane_Interface_Messages1)
        Me.pnlControls.Controls.Add(Me.CtlPane_Keyboard_Shortcuts1)
        Me.pnlControls.Controls.Add(Me.ctlPane_CA_Settings1)
        Me.pnlControls.Controls.Add(Me.ctlPane_CH_TypeName1)
        Me.pnlControls.Controls.Add(Me.ctlPane_CH_Results1)
        Me.pnlControls.Controls.Add(Me.ctlPane_CH_Colors1)
        Me.pnlControls.Location = New System.Drawing.Point(173, 60)
        Me.pnlControls.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(422, 410)
        Me.pnlControls.TabIndex = 9
        '
        'CtlPane_About_FV1
        '
        Me.CtlPane_About_FV1.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.CtlPane_About_FV1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_About_FV1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.CtlPane_About_FV1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_About_FV1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_About_FV1.Margin = New System.Windows.Forms.Padding(0)
        Me.CtlPane_About_FV1.Name = "CtlPane_About_FV1"
        Me.CtlPane_About_FV1.Size = New System.Drawing.Size(421, 409)
        Me.CtlPane_About_FV1.TabIndex = 25
        Me.CtlPane_About_FV1.Visible = False
        '
        'CtlPane_General_Update1
        '
        Me.CtlPane_General_Update1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_General_Update1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_General_Update1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_General_Update1.Name = "CtlPane_General_Update1"
        Me.CtlPane_General_Update1.Size = New System.Drawing.Size(426, 410)
        Me.CtlPane_General_Update1.TabIndex = 21
        '
        'ctlPane_Interface_Font1
        '
        Me.ctlPane_Interface_Font1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_Interface_Font1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_Interface_Font1.Name = "ctlPane_Interface_Font1"
        Me.ctlPane_Interface_Font1.Size = New System.Drawing.Size(418, 409)
        Me.ctlPane_Interface_Font1.TabIndex = 22
        '
        'ctlPane_DesignerExplorer_Settings1
        '
        Me.ctlPane_DesignerExplorer_Settings1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_DesignerExplorer_Settings1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_DesignerExplorer_Settings1.Name = "ctlPane_DesignerExplorer_Settings1"
        Me.ctlPane_DesignerExplorer_Settings1.Size = New System.Drawing.Size(418, 409)
        Me.ctlPane_DesignerExplorer_Settings1.TabIndex = 33
        '
        'CtlPane_DesignerTools_NewControl1
        '
        Me.CtlPane_DesignerTools_NewControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_DesignerTools_NewControl1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_DesignerTools_NewControl1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_DesignerTools_NewControl1.Name = "CtlPane_DesignerTools_NewControl1"
        Me.CtlPane_DesignerTools_NewControl1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_DesignerTools_NewControl1.TabIndex = 37
        Me.CtlPane_DesignerTools_NewControl1.Visible = False
        '
        'ctlPane_SolutionExplorer_Filter1
        '
        Me.ctlPane_SolutionExplorer_Filter1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_SolutionExplorer_Filter1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_SolutionExplorer_Filter1.Name = "ctlPane_SolutionExplorer_Filter1"
        Me.ctlPane_SolutionExplorer_Filter1.Size = New System.Drawing.Size(418, 409)
        Me.ctlPane_SolutionExplorer_Filter1.TabIndex = 36
        '
        'ctlPane_ExtendedFind_Color1
        '
        Me.ctlPane_ExtendedFind_Color1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_ExtendedFind_Color1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_ExtendedFind_Color1.Name = "ctlPane_ExtendedFind_Color1"
        Me.ctlPane_ExtendedFind_Color1.Size = New System.Drawing.Size(422, 409)
        Me.ctlPane_ExtendedFind_Color1.TabIndex = 39
        '
        'ctlPane_TFS_Lockup1
        '
        Me.ctlPane_TFS_Lockup1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_TFS_Lockup1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_TFS_Lockup1.Name = "ctlPane_TFS_Lockup1"
        Me.ctlPane_TFS_Lockup1.Size = New System.Drawing.Size(418, 409)
        Me.ctlPane_TFS_Lockup1.TabIndex = 38
        '
        'ctlPane_Tips_Properties1
        '
        Me.ctlPane_Tips_Properties1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlPane_Tips_Properties1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_Tips_Properties1.Location = New System.Drawing.Point(6, 0)
        Me.ctlPane_Tips_Properties1.Name = "ctlPane_Tips_Properties1"
        Me.ctlPane_Tips_Properties1.Size = New System.Drawing.Size(422, 410)
        Me.ctlPane_Tips_Properties1.TabIndex = 49
        '
        'ctlPane_SolutionExplorer_View1
        '
        Me.ctlPane_SolutionExplorer_View1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_SolutionExplorer_View1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_SolutionExplorer_View1.Name = "ctlPane_SolutionExplorer_View1"
        Me.ctlPane_SolutionExplorer_View1.Size = New System.Drawing.Size(418, 409)
        Me.ctlPane_SolutionExplorer_View1.TabIndex = 32
        '
        'ctlPane_DA_Settings1
        '
        Me.ctlPane_DA_Settings1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_DA_Settings1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_DA_Settings1.Name = "ctlPane_DA_Settings1"
        Me.ctlPane_DA_Settings1.Size = New System.Drawing.Size(422, 409)
        Me.ctlPane_DA_Settings1.TabIndex = 35
        '
        'CtlPane_CodingTools_StandardParameters1
        '
        Me.CtlPane_CodingTools_StandardParameters1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_CodingTools_StandardParameters1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_CodingTools_StandardParameters1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_CodingTools_StandardParameters1.Name = "CtlPane_CodingTools_StandardParameters1"
        Me.CtlPane_CodingTools_StandardParameters1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_CodingTools_StandardParameters1.TabIndex = 34
        Me.CtlPane_CodingTools_StandardParameters1.Visible = False
        '
        'ctlPane_Naming_Standards1
        '
        Me.ctlPane_Naming_Standards1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_Naming_Standards1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_Naming_Standards1.Name = "ctlPane_Naming_Standards1"
        Me.ctlPane_Naming_Standards1.Size = New System.Drawing.Size(422, 409)
        Me.ctlPane_Naming_Standards1.TabIndex = 40
        '
        'CtlPane_CommentingTools_XMLComments1
        '
        Me.CtlPane_CommentingTools_XMLComments1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_CommentingTools_XMLComments1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_CommentingTools_XMLComments1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_CommentingTools_XMLComments1.Name = "CtlPane_CommentingTools_XMLComments1"
        Me.CtlPane_CommentingTools_XMLComments1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_CommentingTools_XMLComments1.TabIndex = 46
        Me.CtlPane_CommentingTools_XMLComments1.Visible = False
        '
        'CtlPane_General_ErrorReporting1
        '
        Me.CtlPane_General_ErrorReporting1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_General_ErrorReporting1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_General_ErrorReporting1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_General_ErrorReporting1.Name = "CtlPane_General_ErrorReporting1"
        Me.CtlPane_General_ErrorReporting1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_General_ErrorReporting1.TabIndex = 45
        Me.CtlPane_General_ErrorReporting1.Visible = False
        '
        'CtlPane_SolutionExplorer_Behavior1
        '
        Me.CtlPane_SolutionExplorer_Behavior1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_SolutionExplorer_Behavior1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_SolutionExplorer_Behavior1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_SolutionExplorer_Behavior1.Name = "CtlPane_SolutionExplorer_Behavior1"
        Me.CtlPane_SolutionExplorer_Behavior1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_SolutionExplorer_Behavior1.TabIndex = 48
        Me.CtlPane_SolutionExplorer_Behavior1.Visible = False
        '
        'CtlPane_SolutionExplorer_Sorting1
        '
        Me.CtlPane_SolutionExplorer_Sorting1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_SolutionExplorer_Sorting1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_SolutionExplorer_Sorting1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_SolutionExplorer_Sorting1.Name = "CtlPane_SolutionExplorer_Sorting1"
        Me.CtlPane_SolutionExplorer_Sorting1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_SolutionExplorer_Sorting1.TabIndex = 47
        Me.CtlPane_SolutionExplorer_Sorting1.Visible = False
        '
        'CtlPane_CommentingTools_StandardComments1
        '
        Me.CtlPane_CommentingTools_StandardComments1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_CommentingTools_StandardComments1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_CommentingTools_StandardComments1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_CommentingTools_StandardComments1.Name = "CtlPane_CommentingTools_StandardComments1"
        Me.CtlPane_CommentingTools_StandardComments1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_CommentingTools_StandardComments1.TabIndex = 42
        Me.CtlPane_CommentingTools_StandardComments1.Visible = False
        '
        'CtlPane_SP_Settings1
        '
        Me.CtlPane_SP_Settings1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_SP_Settings1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_SP_Settings1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_SP_Settings1.Name = "CtlPane_SP_Settings1"
        Me.CtlPane_SP_Settings1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_SP_Settings1.TabIndex = 41
        Me.CtlPane_SP_Settings1.Visible = False
        '
        'CtlPane_General_CodeDB1
        '
        Me.CtlPane_General_CodeDB1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_General_CodeDB1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_General_CodeDB1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_General_CodeDB1.Name = "CtlPane_General_CodeDB1"
        Me.CtlPane_General_CodeDB1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_General_CodeDB1.TabIndex = 44
        Me.CtlPane_General_CodeDB1.Visible = False
        '
        'CtlPane_SP_Paths1
        '
        Me.CtlPane_SP_Paths1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_SP_Paths1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_SP_Paths1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_SP_Paths1.Name = "CtlPane_SP_Paths1"
        Me.CtlPane_SP_Paths1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_SP_Paths1.TabIndex = 43
        Me.CtlPane_SP_Paths1.Visible = False
        '
        'CtlPane_SP_Languages1
        '
        Me.CtlPane_SP_Languages1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_SP_Languages1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_SP_Languages1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_SP_Languages1.Name = "CtlPane_SP_Languages1"
        Me.CtlPane_SP_Languages1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_SP_Languages1.TabIndex = 31
        Me.CtlPane_SP_Languages1.Visible = False
        '
        'CtlPane_General_ID1
        '
        Me.CtlPane_General_ID1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_General_ID1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_General_ID1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_General_ID1.Name = "CtlPane_General_ID1"
        Me.CtlPane_General_ID1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_General_ID1.TabIndex = 15
        Me.CtlPane_General_ID1.Visible = False
        '
        'ctlPane_ExceptionH_Settings1
        '
        Me.ctlPane_ExceptionH_Settings1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlPane_ExceptionH_Settings1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_ExceptionH_Settings1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_ExceptionH_Settings1.Name = "ctlPane_ExceptionH_Settings1"
        Me.ctlPane_ExceptionH_Settings1.Size = New System.Drawing.Size(422, 410)
        Me.ctlPane_ExceptionH_Settings1.TabIndex = 14
        Me.ctlPane_ExceptionH_Settings1.Visible = False
        '
        'ctlPane_CVA_Features1
        '
        Me.ctlPane_CVA_Features1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlPane_CVA_Features1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_CVA_Features1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_CVA_Features1.Name = "ctlPane_CVA_Features1"
        Me.ctlPane_CVA_Features1.Size = New System.Drawing.Size(422, 410)
        Me.ctlPane_CVA_Features1.TabIndex = 13
        Me.ctlPane_CVA_Features1.Visible = False
        '
        'ctlPane_CVA_Availability1
        '
        Me.ctlPane_CVA_Availability1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlPane_CVA_Availability1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_CVA_Availability1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_CVA_Availability1.Name = "ctlPane_CVA_Availability1"
        Me.ctlPane_CVA_Availability1.Size = New System.Drawing.Size(422, 410)
        Me.ctlPane_CVA_Availability1.TabIndex = 18
        Me.ctlPane_CVA_Availability1.Visible = False
        '
        'ctlPane_CodingTools_AutoBrackets1
        '
        Me.ctlPane_CodingTools_AutoBrackets1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlPane_CodingTools_AutoBrackets1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_CodingTools_AutoBrackets1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_CodingTools_AutoBrackets1.Name = "ctlPane_CodingTools_AutoBrackets1"
        Me.ctlPane_CodingTools_AutoBrackets1.Size = New System.Drawing.Size(422, 410)
        Me.ctlPane_CodingTools_AutoBrackets1.TabIndex = 17
        Me.ctlPane_CodingTools_AutoBrackets1.Visible = False
        '
        'CtlPane_CodingTools_TextSuggest1
        '
        Me.CtlPane_CodingTools_TextSuggest1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_CodingTools_TextSuggest1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_CodingTools_TextSuggest1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_CodingTools_TextSuggest1.Name = "CtlPane_CodingTools_TextSuggest1"
        Me.CtlPane_CodingTools_TextSuggest1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_CodingTools_TextSuggest1.TabIndex = 16
        Me.CtlPane_CodingTools_TextSuggest1.Visible = False
        '
        'CtlPane_CodingTools_AutoText1
        '
        Me.CtlPane_CodingTools_AutoText1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_CodingTools_AutoText1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_CodingTools_AutoText1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_CodingTools_AutoText1.Name = "CtlPane_CodingTools_AutoText1"
        Me.CtlPane_CodingTools_AutoText1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_CodingTools_AutoText1.TabIndex = 7
        Me.CtlPane_CodingTools_AutoText1.Visible = False
        '
        'CtlPane_General_Offline1
        '
        Me.CtlPane_General_Offline1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_General_Offline1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_General_Offline1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_General_Offline1.Name = "CtlPane_General_Offline1"
        Me.CtlPane_General_Offline1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_General_Offline1.TabIndex = 8
        Me.CtlPane_General_Offline1.Visible = False
        '
        'CtlPane_About_LD1
        '
        Me.CtlPane_About_LD1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_About_LD1.BackColor = System.Drawing.SystemColors.Control
        Me.CtlPane_About_LD1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_About_LD1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_About_LD1.Name = "CtlPane_About_LD1"
        Me.CtlPane_About_LD1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_About_LD1.TabIndex = 9
        Me.CtlPane_About_LD1.Visible = False
        '
        'ctlPane_Interface_DialogPos1
        '
        Me.ctlPane_Interface_DialogPos1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlPane_Interface_DialogPos1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_Interface_DialogPos1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_Interface_DialogPos1.Name = "ctlPane_Interface_DialogPos1"
        Me.ctlPane_Interface_DialogPos1.Size = New System.Drawing.Size(422, 410)
        Me.ctlPane_Interface_DialogPos1.TabIndex = 10
        '
        'ctlPane_Tips_Delay1
        '
        Me.ctlPane_Tips_Delay1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlPane_Tips_Delay1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_Tips_Delay1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_Tips_Delay1.Name = "ctlPane_Tips_Delay1"
        Me.ctlPane_Tips_Delay1.Size = New System.Drawing.Size(422, 410)
        Me.ctlPane_Tips_Delay1.TabIndex = 12
        '
        'ctlPane_Tips_Status1
        '
        Me.ctlPane_Tips_Status1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlPane_Tips_Status1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_Tips_Status1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_Tips_Status1.Name = "ctlPane_Tips_Status1"
        Me.ctlPane_Tips_Status1.Size = New System.Drawing.Size(422, 410)
        Me.ctlPane_Tips_Status1.TabIndex = 11
        '
        'CtlPane_Interface_Toolbar1
        '
        Me.CtlPane_Interface_Toolbar1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_Interface_Toolbar1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_Interface_Toolbar1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_Interface_Toolbar1.Name = "CtlPane_Interface_Toolbar1"
        Me.CtlPane_Interface_Toolbar1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_Interface_Toolbar1.TabIndex = 27
        '
        'ctlPane_Interface_ToolWindowRestore1
        '
        Me.ctlPane_Interface_ToolWindowRestore1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlPane_Interface_ToolWindowRestore1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_Interface_ToolWindowRestore1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_Interface_ToolWindowRestore1.Name = "ctlPane_Interface_ToolWindowRestore1"
        Me.ctlPane_Interface_ToolWindowRestore1.Size = New System.Drawing.Size(422, 410)
        Me.ctlPane_Interface_ToolWindowRestore1.TabIndex = 26
        '
        'ctlPane_SolutionExplorer_ResultPanes1
        '
        Me.ctlPane_SolutionExplorer_ResultPanes1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_SolutionExplorer_ResultPanes1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_SolutionExplorer_ResultPanes1.Name = "ctlPane_SolutionExplorer_ResultPanes1"
        Me.ctlPane_SolutionExplorer_ResultPanes1.Size = New System.Drawing.Size(420, 409)
        Me.ctlPane_SolutionExplorer_ResultPanes1.TabIndex = 30
        '
        'CtlPane_Interface_Messages1
        '
        Me.CtlPane_Interface_Messages1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_Interface_Messages1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_Interface_Messages1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_Interface_Messages1.Name = "CtlPane_Interface_Messages1"
        Me.CtlPane_Interface_Messages1.Size = New System.Drawing.Size(422, 410)
        Me.CtlPane_Interface_Messages1.TabIndex = 29
        Me.CtlPane_Interface_Messages1.Visible = False
        '
        'CtlPane_Keyboard_Shortcuts1
        '
        Me.CtlPane_Keyboard_Shortcuts1.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.CtlPane_Keyboard_Shortcuts1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlPane_Keyboard_Shortcuts1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtlPane_Keyboard_Shortcuts1.Location = New System.Drawing.Point(0, 0)
        Me.CtlPane_Keyboard_Shortcuts1.Name = "CtlPane_Keyboard_Shortcuts1"
        Me.CtlPane_Keyboard_Shortcuts1.Size = New System.Drawing.Size(426, 410)
        Me.CtlPane_Keyboard_Shortcuts1.TabIndex = 28
        '
        'ctlPane_CA_Settings1
        '
        Me.ctlPane_CA_Settings1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_CA_Settings1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_CA_Settings1.Name = "ctlPane_CA_Settings1"
        Me.ctlPane_CA_Settings1.Size = New System.Drawing.Size(422, 409)
        Me.ctlPane_CA_Settings1.TabIndex = 20
        '
        'ctlPane_CH_TypeName1
        '
        Me.ctlPane_CH_TypeName1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_CH_TypeName1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_CH_TypeName1.Name = "ctlPane_CH_TypeName1"
        Me.ctlPane_CH_TypeName1.Size = New System.Drawing.Size(422, 409)
        Me.ctlPane_CH_TypeName1.TabIndex = 19
        '
        'ctlPane_CH_Results1
        '
        Me.ctlPane_CH_Results1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_CH_Results1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_CH_Results1.Name = "ctlPane_CH_Results1"
        Me.ctlPane_CH_Results1.Size = New System.Drawing.Size(422, 409)
        Me.ctlPane_CH_Results1.TabIndex = 24
        '
        'ctlPane_CH_Colors1
        '
        Me.ctlPane_CH_Colors1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPane_CH_Colors1.Location = New System.Drawing.Point(0, 0)
        Me.ctlPane_CH_Colors1.Name = "ctlPane_CH_Colors1"
        Me.ctlPane_CH_Colors1.Size = New System.Drawing.Size(422, 409)
        Me.ctlPane_CH_Colors1.TabIndex = 23
        '
        'picAttention
        '
        Me.picAttention.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picAttention.Image = CType(resources.GetObject("picAttention.Image"), System.Drawing.Image)
        Me.picAttention.Location = New System.Drawing.Point(84, 490)
        Me.picAttention.Name = "picAttention"
        Me.picAttention.Size = New System.Drawing.Size(22, 15)
        Me.picAttention.TabIndex = 41
        Me.picAttention.TabStop = False
        Me.picAttention.Visible = False
        '
        'lblAttention
        '
        Me.lblAttention.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAttention.AutoSize = True
        Me.lblAttention.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAttention.Location = New System.Drawing.Point(104, 491)
        Me.lblAttention.Name = "lblAttention"
        Me.lblAttention.Size = New System.Drawing.Size(260, 13)
        Me.lblAttention.TabIndex = 52
        Me.lblAttention.Text = "Restart CodeSMART for some settings to take effect"
        Me.lblAttention.Visible = False
        '
        'lblNodeSearch1
        '
        Me.lblNodeSearch1.AutoSize = True
        Me.lblNodeSearch1.BackColor = System.Drawing.SystemColors.Window
        Me.lblNodeSearch1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNodeSearch1.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lblNodeSearch1.Location = New System.Drawing.Point(10, 62)
        Me.lblNodeSearch1.Name = "lblNodeSearch1"
        Me.lblNodeSearch1.Size = New System.Drawing.Size(119, 13)
        Me.lblNodeSearch1.TabIndex = 4
        Me.lblNodeSearch1.Text = "<Search for category>"
        '
        'ctlOptionsSelector1
        '
        Me.ctlOptionsSelector1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ctlOptionsSelector1.BackColor = System.Drawing.SystemColors.Window
        Me.ctlOptionsSelector1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlOptionsSelector1.Location = New System.Drawing.Point(7, 87)
        Me.ctlOptionsSelector1.Name = "ctlOptionsSelector1"
        Me.ctlOptionsSelector1.Size = New System.Drawing.Size(157, 382)
        Me.ctlOptionsSelector1.TabIndex = 6
        '
        'ctlShape2
        '
        Me.ctlShape2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ctlShape2.BackColor = System.Drawing.SystemColors.Window
        Me.ctlShape2.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.ctlShape2.Location = New System.Drawing.Point(6, 85)
        Me.ctlShape2.Name = "ctlShape2"
        Me.ctlShape2.Size = New System.Drawing.Size(160, 387)
        Me.ctlShape2.TabIndex = 48
        Me.ctlShape2.TabStop = False
        '
        'ctlShape1
        '
        Me.ctlShape1.BackColor = System.Drawing.SystemColors.Window
        Me.ctlShape1.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.ctlShape1.Location = New System.Drawing.Point(6, 58)
        Me.ctlShape1.Name = "ctlShape1"
        Me.ctlShape1.Size = New System.Drawing.Size(160, 21)
        Me.ctlShape1.TabIndex = 49
        Me.ctlShape1.TabStop = False
        '
        'ctlShape3
        '
        Me.ctlShape3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlShape3.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.ctlShape3.Location = New System.Drawing.Point(172, 58)
        Me.ctlShape3.Margin = New System.Windows.Forms.Padding(0)
        Me.ctlShape3.Name = "ctlShape3"
        Me.ctlShape3.Size = New System.Drawing.Size(425, 414)
        Me.ctlShape3.TabIndex = 47
        Me.ctlShape3.TabStop = False
        '
        'FOptions
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(602, 516)
        Me.Controls.Add(Me.lblNodeSearch1)
        Me.Controls.Add(Me.pnlControls)
        Me.Controls.Add(Me.tvwSearch)
        Me.Controls.Add(Me.ctlOptionsSelector1)
        Me.Controls.Add(Me.ctlShape2)
        Me.Controls.Add(Me.lblAttention)
        Me.Controls.Add(Me.ctlShape1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.picAttention)
        Me.Controls.Add(Me.frameTitle)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.ctlShape3)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FOptions"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "CodeSMART Control Panel"
        Me.frameTitle.ResumeLayout(False)
        Me.frameTitle.PerformLayout()
        Me.pnlControls.ResumeLayout(False)
        CType(Me.picAttention, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents frameTitle As System.Windows.Forms.GroupBox
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents lblStatic As System.Windows.Forms.Label
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents ctlShape1 As SyvoRix.CodeSMART2008_2K5.Options.ctlShape
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents tvwSearch As System.Windows.Forms.TreeView
    Friend WithEvents ctlOptionsSelector1 As SyvoRix.CodeSMART2008_2K5.Options.ctlOptionsSelector
    Friend WithEvents ctlShape2 As SyvoRix.CodeSMART2008_2K5.Options.ctlShape
    Friend WithEvents ctlShape3 As SyvoRix.CodeSMART2008_2K5.Options.ctlShape
    Friend WithEvents pnlControls As System.Windows.Forms.Panel
    Friend WithEvents CtlPane_CodingTools_TextSuggest1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CodingTools_TextSuggest
    Friend WithEvents CtlPane_CodingTools_AutoText1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CodingTools_AutoText
    Friend WithEvents CtlPane_General_Offline1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_General_Offline
    Friend WithEvents CtlPane_Interface_Messages1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Interface_Messages
    Friend WithEvents CtlPane_General_ID1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_General_ID
    Friend WithEvents CtlPane_SP_Languages1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SP_Languages
    Friend WithEvents CtlPane_SP_Paths1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SP_Paths
    Friend WithEvents CtlPane_SP_Settings1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SP_Settings
    Friend WithEvents CtlPane_General_CodeDB1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_General_CodeDB
    Friend WithEvents CtlPane_About_FV1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_About_FV
    Friend WithEvents CtlPane_CommentingTools_StandardComments1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CommentingTools_StandardComments
    Friend WithEvents CtlPane_About_LD1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_About_LD
    Friend WithEvents CtlPane_SolutionExplorer_Sorting1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SolutionExplorer_Sorting
    Friend WithEvents CtlPane_SolutionExplorer_Behavior1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SolutionExplorer_Behavior
    Friend WithEvents CtlPane_Interface_Toolbar1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Interface_Toolbar
    Friend WithEvents CtlPane_General_ErrorReporting1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_General_ErrorReporting
    Friend WithEvents CtlPane_DesignerTools_NewControl1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_DesignerTools_NewControl
    Friend WithEvents CtlPane_CommentingTools_XMLComments1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CommentingTools_XMLComments
    Friend WithEvents ctlPane_DA_Settings1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_DA_Settings
    Friend WithEvents CtlPane_CodingTools_StandardParameters1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CodingTools_StandardParameters
    Friend WithEvents ctlPane_CodingTools_AutoBrackets1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CodingTools_AutoBrackets
    Friend WithEvents ctlPane_CVA_Availability1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CVA_Availability
    Friend WithEvents ctlPane_CVA_Features1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CVA_Features
    Friend WithEvents ctlPane_ExceptionH_Settings1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_ExceptionH_Settings
    Friend WithEvents picAttention As System.Windows.Forms.PictureBox
    Friend WithEvents lblAttention As System.Windows.Forms.Label
    Friend WithEvents ctlPane_Tips_Delay1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Tips_Delay
    Friend WithEvents ctlPane_Tips_Status1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Tips_Status
    Friend WithEvents ctlPane_Tips_Properties1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Tips_Properties
    Friend WithEvents ctlPane_Interface_ToolWindowRestore1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Interface_ToolWindowRestore
    Friend WithEvents ctlPane_SolutionExplorer_View1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SolutionExplorer_View
    Friend WithEvents ctlPane_SolutionExplorer_ResultPanes1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SolutionExplorer_ResultPanes
    Friend WithEvents CtlPane_Keyboard_Shortcuts1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Keyboard_Shortcuts
    Friend WithEvents ctlPane_TFS_Lockup1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_TFS_Lockup
    Friend WithEvents ctlPane_Naming_Standards1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Naming_Standards
    Friend WithEvents ctlPane_Interface_DialogPos1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Interface_DialogPos
    Friend WithEvents ctlPane_CA_Settings1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CA_Settings
    Friend WithEvents ctlPane_CH_TypeName1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CH_TypeName
    Friend WithEvents ctlPane_CH_Results1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CH_Results
    Friend WithEvents ctlPane_CH_Colors1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_CH_Colors
    Friend WithEvents ctlPane_ExtendedFind_Color1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_ExtendedFind_Color
    Friend WithEvents ctlPane_DesignerExplorer_Settings1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_DesignerExplorer_Settings
    Friend WithEvents ctlPane_SolutionExplorer_Filter1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_SolutionExplorer_Filter
    Friend WithEvents ctlPane_Interface_Font1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_Interface_Font
    Friend WithEvents CtlPane_General_Update1 As SyvoRix.CodeSMART2008_2K5.Options.ctlPane_General_Update
    Friend WithEvents lblNodeSearch1 As System.Windows.Forms.Label
End Class
