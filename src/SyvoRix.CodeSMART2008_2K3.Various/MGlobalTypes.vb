' Holds shared warning text that HotKey shows when its usage counter is positive.
Option Strict On
Option Explicit On

Module MGlobalTypes
    Public Const S_DEMO_TIMED_POPUP As String = _
        "This feature is available two times per session in the evaluation version."
End Module
