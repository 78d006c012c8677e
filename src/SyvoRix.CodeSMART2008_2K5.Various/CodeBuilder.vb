' The tri-state of the designer helper's IsPropertyBrowsable (1 browsable, 0 not, -1 unknown) that the control spy
' compares with; no file declares it.
Module CodeBuilder
    Public Enum EDynamicTriState
        dtsUnknown = -1
        dtsFalse = 0
        dtsTrue = 1
    End Enum
End Module
