' Exception with a fixed message signalling an unsupported language, optionally wrapping the
' underlying cause.
Option Strict On
Option Explicit On 

''' -----------------------------------------------------------------------------
''' <summary>
''' Exception Class for LanguageNotSupported
''' </summary>
''' -----------------------------------------------------------------------------
Public Class LanguageNotSupportedException : Inherits Exception

    Public Sub New()
        MyBase.New("Language not supported")
    End Sub

    ''' <summary>
    ''' Keeps the original exception as InnerException under the same fixed message.
    ''' </summary>
    Public Sub New(ByVal e As Exception)
        MyBase.New("Language not supported", e)
    End Sub

End Class
