Imports System.Reflection

''' <summary>
''' Exposed to COM under a fixed class GUID, so COM clients can create it by that identity and call
''' GetAssemblyName.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True), _
 System.Runtime.InteropServices.Guid("BB975B62-1CF0-4039-99F5-7D10FDFBE0F3")> _
Public Class CAsmData

    Public Function GetAssemblyName(ByVal sAssemblyFile As String) As String
        Dim objDomain As AppDomain = Nothing
        Try
            ' A separate domain lets the loaded assembly be released by unloading it. Its base is
            ' this assembly's folder, so the callback's own code can load there.
            objDomain = AppDomain.CreateDomain("CAsmData", Nothing, New AppDomainSetup With {.ApplicationBase = IO.Path.GetDirectoryName(GetType(CAsmData).Assembly.Location)})
            objDomain.SetData("AssemblyFile", sAssemblyFile)
            ' The Shared callback runs inside the new domain. The file name goes in and the result
            ' comes out through named domain data slots.
            objDomain.DoCallBack(AddressOf ReadAssemblyName)
            Return CStr(objDomain.GetData("AssemblyName"))
        Catch err As Exception
            Return ""
        Finally
            If objDomain IsNot Nothing Then AppDomain.Unload(objDomain)
        End Try
    End Function

    Private Shared Sub ReadAssemblyName()
        Dim asmX As Assembly = Assembly.LoadFrom(CStr(AppDomain.CurrentDomain.GetData("AssemblyFile")))
        Dim myTypes() As Type = asmX.GetTypes()
        ' An assembly with no types throws here, so the result is empty; a first type with no
        ' namespace returns Nothing.
        AppDomain.CurrentDomain.SetData("AssemblyName", myTypes(0).Namespace)
    End Sub

    Public Function GetTypeFullName(ByVal prjX As EnvDTE.Project, ByVal sType As String) As String

    End Function

End Class
