' Shared types and constants for the add-in. The exception always carries the message "Language
' not supported", and one overload also keeps the causing exception. The plugin record pairs a
' name with a file name and two load flags. The module holds the application name, the
' brace-delimited placeholder tokens, the menu captions and one command bar field.
Imports Microsoft.VisualStudio.CommandBars

Public Class LanguageNotSupportedException
    Inherits Exception
    Public Sub New()
        MyBase.New("Language not supported")
    End Sub

    ''' <summary>
    ''' Passing the cause to the base constructor keeps it as InnerException under the same fixed
    ''' message.
    ''' </summary>
    Public Sub New(ByVal e As Exception)
        MyBase.New("Language not supported", e)
    End Sub

End Class

Public Class PluginInfo

    Public PluginName As String = ""
    Public PluginFileName As String = ""
    Public MustLoad As Boolean
    Public Loaded As Boolean

    ''' <summary>
    ''' A new entry starts with MustLoad True and Loaded False. Both are public fields, so callers
    ''' change them directly.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal FileName As String)
        PluginName = Name
        PluginFileName = FileName
        MustLoad = True
        Loaded = False
    End Sub

End Class


Public Module GlobalTypes

    Public Const S_APP_NAME As String = "CodeSMART"
    Public Const S_ID_SOLUTION_NAME As String = "{SolutionName}"
    Public Const S_ID_PROJECT_NAME As String = "{ProjectName}"
    Public Const S_ID_DOCUMENT_NAME As String = "{DocumentName}"
    Public Const S_ID_CLASS_NAME As String = "{ClassName}"
    Public Const S_ID_MEMBER_NAME As String = "{MemberName}"
    Public Const S_ID_MEMBER_TYPE As String = "{MemberType}"
    Public Const S_ID_MEMBER_RETURN_TYPE As String = "{MemberReturnType}"
    Public Const S_ID_MEMBER_SCOPE As String = "{MemberScope}"
    Public Const S_ID_PARAMETER_NAME As String = "{ParameterName}"
    Public Const S_ID_PARAMETER_TYPE As String = "{ParameterType}"
    Public Const S_ID_COMPUTER_NAME As String = "{ComputerName}"
    Public Const S_ID_USER_NAME As String = "{UserName}"
    Public Const S_ID_DATE As String = "{Date}"
    Public Const S_ID_TIME As String = "{Time}"
    Public Const S_ID_PROMPT As String = "{Prompt}"
    Public Const S_INSERT_DOCUMENT_HEADER As String = "Insert document header..."
    Public Const S_INSERT_CLASS_HEADER As String = "Insert class header..."
    Public Const S_INSERT_MEMBER_HEADER As String = "Insert member header..."
    Public Const S_EMBRACE_ADDED_BY As String = "Embrace Comment <Added by... at... on...>"
    Public Const S_EMBRACE_MODIFIED_BY As String = "Embrace Comment <Modified by... at... on...>"
    Public Const S_EMBRACE_REMOVED_BY As String = "Embrace Comment <Removed by... at... on...>"

    ''' <summary>
    ''' As a module field it is shared across the assembly and stays Nothing until some code assigns
    ''' it.
    ''' </summary>
    Public oFakeToolbar As CommandBar

End Module
