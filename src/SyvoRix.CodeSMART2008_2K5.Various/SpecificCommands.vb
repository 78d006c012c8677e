' Holds string constants for the Code Library explorer: one command bar name and nine command
' names. CodeLibraryCommandbars passes each command name to CmbUtils twice, once when registering
' the command and once when adding its button.
#Region " Option Explicit "

Option Explicit On
Option Strict On

#End Region

Friend Module SpecificCommands

#Region " CommandBar Names "

	Public Const CMB_CodeLibrary As String = "Code Library Explorer - by CodeSMART"

#End Region

#Region " Code Library "

	Public Const NewFolder As String = "CodeLibrary_NewFolder"
	Public Const NewItem As String = "CodeLibrary_NewItem"
	Public Const InsertInCode As String = "CodeLibrary_InsertInCode"
	Public Const InsertIterativeCode As String = "CodeLibrary_InsertIterativeCode"
	Public Const CopyToClipboard As String = "CodeLibrary_CopyToClipboard"
	Public Const Rename As String = "CodeLibrary_Rename"
	Public Const Delete As String = "CodeLibrary_Delete"
	Public Const Refresh As String = "CodeLibrary_Refresh"
	Public Const ChangeSplit As String = "CodeLibrary_ChangeSplit"

#End Region

End Module
