Imports EnvDTE

''' <summary>
''' Class for all AXT specific exceptions
''' </summary>
<Serializable()> _
Public Class SyvoRixException
	Inherits ApplicationException

	''' <summary>
	''' Default (parameterless) constructor of the SyvoRixException class
	''' </summary>
	Public Sub New()
		MyBase.New()
	End Sub

	Public Sub New(ByVal Message As String)
		MyBase.New(Message)
	End Sub

	''' <summary>
	''' Overloaded constructor for the SyvoRixException class
	''' </summary>
	''' <param name="Message">Text message of the exception</param>
	''' <param name="e">Inner exception</param>
	Public Sub New(ByVal Message As String, ByVal e As Exception)
		MyBase.New(Message, e)
	End Sub

	''' <summary>
	''' Overloaded constructor for the SyvoRixException class
	''' </summary>
	''' <param name="e">Inner exception</param>
	Public Sub New(ByVal e As Exception)
		' Used when wrapping parser errors: the message is fixed and the real cause is in
		' InnerException.
		MyBase.New("See the inner exception", e)
	End Sub
End Class
