' Element kinds for ConformsToStandards; values 3 to 5 match ClassKind.
Imports AxCsNamingStandardsNet2K5
Imports CyvaTor

Public Enum ElementKind As Integer
    ekControl = 1
    ekVariable = 2
    ekExceptionClass = 3
    ekAttributeClass = 4
    ekEventHandlerClass = 5
    ekInterface = 6
End Enum
