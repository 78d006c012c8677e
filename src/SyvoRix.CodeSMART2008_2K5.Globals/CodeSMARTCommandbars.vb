''' <summary>
''' Holds the fixed names of the add-in's toolbars and of the result pane menu, which are used to
''' find or create those command bars by exact name.
''' </summary>
Public Module CodeSMARTCommandbars

	Public Const CMB_TBR_NAVIGATION_IDE_TOOLS As String = "Navigation and IDE Tools - by CodeSMART"
	Public Const CMB_TBR_CODE_EDIT_TOOLS As String = "Code Edit Tools - by CodeSMART"
	Public Const CMB_TBR_MANAGERS_OTHER_TOOLS As String = "Managers and Review Tools - by CodeSMART"

	Public Const CMB_TBR_DESIGNER_EDIT_TOOLS As String = "Designer Edit Tools - by CodeSMART"

	Public Const CMB_MENU_RESULT_PANE As String = "Result Pane Menu - by CodeSMART"

End Module
