Imports EnvDTE

Public Enum HandlerType
    NotSpecifiedHandler = 0
    SKIPHandler = 1
    AHandler = 2
End Enum

''' <summary>
''' One inserted block: its header and its footer, each between a start and an end edit point.
''' </summary>
Friend Structure TryCatchBlock
    Public bIsOK As Boolean
    Public epHeaderStart As EnvDTE.EditPoint
    Public epHeaderEnd As EnvDTE.EditPoint
    Public epFooterStart As EnvDTE.EditPoint
    Public epFooterEnd As EnvDTE.EditPoint
End Structure
