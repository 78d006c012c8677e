''' <summary>
''' Declares application-wide string constants and one shared field; nothing here is computed. The
''' constants are brace-delimited placeholder tokens such as {SolutionName}, {MemberName} and
''' {Date}, toolbar captions, and captions for the header-insertion and embrace-comment commands.
''' The module itself substitutes no tokens, so they take effect only where other code matches them
''' literally, braces and case included. oFakeToolbar is a shared CommandBar field that stays
''' Nothing until some other code assigns it.
''' </summary>
Public Module GlobalTypes

    Public Const S_APP_NAME = "CodeSMART"

    Public Const S_ID_SOLUTION_NAME = "{SolutionName}"
    Public Const S_ID_PROJECT_NAME = "{ProjectName}"
    Public Const S_ID_DOCUMENT_NAME = "{DocumentName}"

    Public Const S_ID_CLASS_NAME = "{ClassName}"

    Public Const S_ID_MEMBER_NAME = "{MemberName}"
    Public Const S_ID_MEMBER_TYPE = "{MemberType}"
    Public Const S_ID_MEMBER_RETURN_TYPE = "{MemberReturnType}"
    Public Const S_ID_MEMBER_SCOPE = "{MemberScope}"
    Public Const S_ID_PARAMETER_NAME = "{ParameterName}"
    Public Const S_ID_PARAMETER_TYPE = "{ParameterType}"

    Public Const S_ID_COMPUTER_NAME = "{ComputerName}"
    Public Const S_ID_USER_NAME = "{UserName}"

    Public Const S_ID_DATE = "{Date}"
    Public Const S_ID_TIME = "{Time}"
    Public Const S_ID_PROMPT = "{Prompt}"

    Public Const S_TBR_NAVIGATION_IDE_TOOLS = "Navigation and IDE Tools - by CodeSMART"
    Public Const S_TBR_CODE_EDIT_TOOLS = "Code Edit Tools - by CodeSMART"

    Public Const S_TBR_MANAGERS_OTHER_TOOLS = "Managers and Review Tools - by CodeSMART"
    Public Const S_TBR_DESIGNER_EDIT_TOOLS = "Designer Edit Tools - by CodeSMART"


    Public Const S_INSERT_DOCUMENT_HEADER = "Insert document header..."
    Public Const S_INSERT_CLASS_HEADER = "Insert class header..."
    Public Const S_INSERT_MEMBER_HEADER = "Insert member header..."

    Public Const S_EMBRACE_ADDED_BY = "Embrace Comment <Added by... at... on...>"
    Public Const S_EMBRACE_MODIFIED_BY = "Embrace Comment <Modified by... at... on...>"
    Public Const S_EMBRACE_REMOVED_BY = "Embrace Comment <Removed by... at... on...>"


    Public oFakeToolbar As Microsoft.VisualStudio.CommandBars.CommandBar

End Module
