''' <summary>
''' The kind of editor window that WindowHandler.ActiveEditorWindowType finds: a code (text)
''' window, a designer, or none.
''' </summary>
Public Enum ActiveEditorWindowTypeEnum
    wtTextDocument = 0
    wtDesigner = 1
    wtNone = 2
End Enum
