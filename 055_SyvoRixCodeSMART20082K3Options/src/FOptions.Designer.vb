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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents CtlPane_Interface_Font1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_Interface_Font
    Friend WithEvents ctlShape1 As SyvoRix.CodeSMART2008_2K3.Options.ctlShape
    Friend WithEvents ctlPane_SolutionExplorer_Filter1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_SolutionExplorer_Filter
    Friend WithEvents ctlPane_DesignerExplorer_Settings1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_DesignerExplorer_Settings
    Friend WithEvents ctlPane_ExtendedFind_Color1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_ExtendedFind_Color
    Friend WithEvents CtlPane_Naming_Standards1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_Naming_Standards
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents ctlPane_CA_Settings1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_CA_Settings
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ctlPane_DA_Settings1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_DA_Settings
    Friend WithEvents frameTitle As System.Windows.Forms.GroupBox
    Friend WithEvents CtlPane_General_Update1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_General_Update
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents lblStatic As System.Windows.Forms.Label
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents tvwSearch As System.Windows.Forms.TreeView
    Friend WithEvents ctlOptionsSelector1 As SyvoRix.CodeSMART2008_2K3.Options.ctlOptionsSelector
    Friend WithEvents ctlPane_Keyboard_Shortcuts1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_Keyboard_Shortcuts
    Friend WithEvents ctlShape2 As SyvoRix.CodeSMART2008_2K3.Options.ctlShape
    Friend WithEvents ctlShape3 As SyvoRix.CodeSMART2008_2K3.Options.ctlShape
    Friend WithEvents pnlControls As System.Windows.Forms.Panel
    Friend WithEvents ctlPane_SolutionExplorer_ResultPanes1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_SolutionExplorer_ResultPanes
    Friend WithEvents CtlPane_CodingTools_TextSuggest1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_CodingTools_TextSuggest
    Friend WithEvents CtlPane_CodingTools_AutoText1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_CodingTools_AutoText
    Friend WithEvents CtlPane_General_Offline1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_General_Offline
    Friend WithEvents CtlPane_SP_Paths1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_SP_Paths
    Friend WithEvents CtlPane_Other_AutoBackup1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_Other_AutoBackup
    Friend WithEvents CtlPane_SP_Languages1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_SP_Languages
    Friend WithEvents CtlPane_Other_Autosave1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_Other_Autosave
    Friend WithEvents CtlPane_Interface_Messages1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_Interface_Messages
    Friend WithEvents ctlPane_SolutionExplorer_View1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_SolutionExplorer_View
    Friend WithEvents CtlPane_About_SignUp1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_About_SignUp
    Friend WithEvents CtlPane_General_ID1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_General_ID
    Friend WithEvents ctlPane_Tips_Status1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_Tips_Status
    Friend WithEvents CtlPane_SP_Settings1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_SP_Settings
    Friend WithEvents CtlPane_General_CodeDB1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_General_CodeDB
    Friend WithEvents CtlPane_About_FV1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_About_FV
    Friend WithEvents lblNodeSearch As System.Windows.Forms.Label
    Friend WithEvents ctlPane_Tips_Properties1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_Tips_Properties
    Friend WithEvents ctlPane_Tips_Delay1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_Tips_Delay
    Friend WithEvents CtlPane_CommentingTools_StandardComments1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_CommentingTools_StandardComments
    Friend WithEvents CtlPane_About_LD1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_About_LD
    Friend WithEvents CtlPane_SolutionExplorer_Sorting1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_SolutionExplorer_Sorting
    Friend WithEvents ctlPane_Interface_ToolWindowRestore1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_Interface_ToolWindowRestore
    Friend WithEvents CtlPane_SolutionExplorer_Behavior1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_SolutionExplorer_Behavior
    Friend WithEvents CtlPane_Other_ControlRenaming1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_Other_ControlRenaming
    Friend WithEvents CtlPane_Interface_Toolbar1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_Interface_Toolbar
    Friend WithEvents ctlPane_Interface_DialogPos1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_Interface_DialogPos
    Friend WithEvents CtlPane_General_ErrorReporting1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_General_ErrorReporting
    Friend WithEvents CtlPane_DesignerTools_NewControl1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_DesignerTools_NewControl
    Friend WithEvents CtlPane_CommentingTools_XMLComments1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_CommentingTools_XMLComments
    Friend WithEvents ctlPane_CodingTools_AutoBrackets1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_CodingTools_AutoBrackets
    Friend WithEvents CtlPane_CodingTools_StandardParameters1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_CodingTools_StandardParameters
    Friend WithEvents lblAttention As System.Windows.Forms.Label
    Friend WithEvents ctlPane_CVA_Availability1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_CVA_Availability
    Friend WithEvents ctlPane_CVA_Features1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_CVA_Features
    Friend WithEvents picAttention As System.Windows.Forms.PictureBox
    Friend WithEvents ctlPane_DesignerTools_Assistant1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_DesignerTools_Assistant
    Friend WithEvents ctlPane_ExceptionH_Settings1 As SyvoRix.CodeSMART2008_2K3.Options.ctlPane_ExceptionH_Settings
End Class
