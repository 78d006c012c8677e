' Class kinds for GetStdClassName; their values equal the matching ElementKind class entries.
Imports AxCsNamingStandardsNet2K5
Imports CyvaTor

Public Enum ClassKind As Integer
    ckException = 3
    ckAttribute = 4
    ckEventHandler = 5
End Enum
