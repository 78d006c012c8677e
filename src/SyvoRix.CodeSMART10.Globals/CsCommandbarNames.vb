''' <summary>
''' Holds the captions of four toolbars and one result-pane menu as string constants; each caption
''' begins with the same text as S_APP_NAME.
''' </summary>
Public Module CsCommandbarNames

    Public Const CMB_TBR_NAVIGATION_IDE_TOOLS As String = "CodeSMART Navigation and IDE Tools"
    Public Const CMB_TBR_CODE_EDIT_TOOLS As String = "CodeSMART Code Edit Tools"
    Public Const CMB_TBR_MANAGERS_OTHER_TOOLS As String = "CodeSMART Managers and Review Tools"
    Public Const CMB_TBR_DESIGNER_EDIT_TOOLS As String = "CodeSMART Designer Edit Tools"

    Public Const CMB_MENU_RESULT_PANE As String = "CodeSMART Result Pane Menu"

End Module
