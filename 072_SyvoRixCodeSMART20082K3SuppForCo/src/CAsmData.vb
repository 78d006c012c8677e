Imports System.Reflection

<System.Runtime.InteropServices.ComVisible(True), _
 System.Runtime.InteropServices.Guid("BB975B62-1CF0-4039-99F5-7D10FDFBE0F3")> _
Public Class CAsmData

    Public Function GetAssemblyName(ByVal sAssemblyFile As String) As String
        Try
            Dim asmX As Assembly = Assembly.LoadFrom(sAssemblyFile)
            Dim mtdX() As Type = asmX.GetTypes()
            ' An assembly with no types throws here, so the result is empty; a first type with no
            ' namespace returns Nothing.
            Return mtdX(0).Namespace
        Catch err As Exception
            Return ""
        End Try
    End Function

    Public Function GetTypeFullName(ByVal prjX As EnvDTE.Project, ByVal sType As String) As String

    End Function

End Class
