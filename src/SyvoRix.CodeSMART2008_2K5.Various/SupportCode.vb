' The scopes that TcBlocksInserter takes and hands the support library's CDTESupport.MemberCount; no file gives their
' values.
Module SupportCode
    Public Enum eScopeX
        SXMember = 0
        SXClass = 1
        SXComponent = 2
    End Enum
End Module
