Option Explicit On
Option Strict On

Namespace My
    Partial Friend Class MyApplication

    End Class
End Namespace
