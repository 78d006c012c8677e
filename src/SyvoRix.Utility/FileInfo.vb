Option Explicit On 
Option Strict On
Imports System.IO
''' <summary>
'''  FileInfo is a helper class, provides informations about a file
''' </summary>
''' <remarks></remarks>
Public Class FileInfo
    Function FileExists(ByVal FileName As String) As Boolean
        FileExists = False
        ' Returns False for a missing file, a directory, an empty or invalid path, or a path the
        ' caller cannot read.
        FileExists = File.Exists(FileName)
    End Function
End Class ' End of class
