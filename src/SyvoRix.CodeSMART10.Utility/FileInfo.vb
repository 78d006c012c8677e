' Instance wrapper around IO.File.Exists, which returns False rather than throwing for invalid
' paths.
Option Strict Off
Option Explicit On

Imports System

Public Class FileInfo
    '   Service functions dealing with files
    Public Sub New()
        MyBase.New()
    End Sub

    Public Function FileExists(ByVal FileName As String) As Boolean
        Return IO.File.Exists(FileName)
    End Function

End Class
