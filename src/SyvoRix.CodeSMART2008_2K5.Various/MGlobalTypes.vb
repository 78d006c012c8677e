' Declares one module-level string constant holding an evaluation-version notice.
Option Strict On
Option Explicit On

Module MGlobalTypes
    Public Const S_DEMO_TIMED_POPUP As String = "This feature is available two times per session in the evaluation version."

End Module
