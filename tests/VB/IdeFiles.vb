Imports System.IO

''' <summary>
''' Source files in a new folder, for the stand-in IDE to open.
''' </summary>
Friend Module IdeFiles

    Public Function IdeFolder(ByVal ParamArray aFiles() As String) As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "ide_" & Guid.NewGuid().ToString("N"))
        For i As Integer = 0 To aFiles.Length - 1 Step 2
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(sFolder, aFiles(i))))
            File.WriteAllText(Path.Combine(sFolder, aFiles(i)), aFiles(i + 1))
        Next
        Return sFolder
    End Function

End Module
