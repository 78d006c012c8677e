' Holds a success flag and edit points bounding a header and footer. HandlerType names three
' handler kinds.
Option Strict On
Option Explicit On


Imports EnvDTE

Public Enum HandlerType
    NotSpecifiedHandler = 0
    SKIPHandler = 1
    AHandler = 2
End Enum

Friend Structure TryCatchBlock
    Public bIsOK As Boolean
    Public epHeaderStart As EnvDTE.EditPoint
    Public epHeaderEnd As EnvDTE.EditPoint
    Public epFooterStart As EnvDTE.EditPoint
    Public epFooterEnd As EnvDTE.EditPoint
End Structure
