' Serializable base exception on ApplicationException, whose constructors pass a message and inner
' exception straight to the base class.
Option Explicit On 
Option Strict On


''' <summary>
''' Base class for SyvoRix exceptions
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SyvoRixException : Inherits ApplicationException

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal Message As String)
        MyBase.New(Message)
    End Sub
    Public Sub New(ByVal Message As String, ByVal e As Exception)
        MyBase.New(Message, e)
    End Sub
    ''' <summary>
    ''' Gives a fixed message, so callers such as AppSettingsXml keep the real XmlException as
    ''' InnerException.
    ''' </summary>
    Public Sub New(ByVal e As Exception)
        MyBase.New("See the inner exception", e)
    End Sub

End Class
