Imports EnvDTE

''' <summary>
''' Class containing some simple document-related methods
''' </summary>
Public Class FileInfo

Public Sub New()
	Return
End Sub

	''' <summary>
	''' Determines whether a file exists using System.IO.File.
	''' </summary>
	''' <param name="FileName">Name of the file to check</param>
	''' <returns>Value indicating whether the file exists</returns>
	Public Function FileExists(ByVal FileName As String) As Boolean
		Dim bRet As Boolean = False

		' Returns False for an empty or invalid path rather than throwing.
		Return System.IO.File.Exists(FileName)
	End Function
End Class
