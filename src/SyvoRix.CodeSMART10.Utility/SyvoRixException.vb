' Application exception raised by the settings and IDE helpers here; the single-argument overload
' wraps an inner exception under a fixed generic message.
Option Strict On
Imports System

<Serializable()> _
Public Class SyvoRixException
    Inherits ApplicationException

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub

    Public Sub New(ByVal Message As String, ByVal e As Exception)
        MyBase.New(Message, e)
    End Sub

    Public Sub New(ByVal e As Exception)
        MyBase.New("See the inner exception", e)
    End Sub

End Class
