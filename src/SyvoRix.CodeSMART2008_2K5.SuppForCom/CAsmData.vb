' Exposes a COM-visible class that reports the namespace of the first type defined in an assembly
' file. GetAssemblyName loads the file inside a temporary AppDomain, passes the path in and the
' namespace out through that domain's data slots, and then unloads the domain so the assembly does
' not stay loaded in the caller's domain.
Option Explicit On
Option Strict On

Imports System
Imports System.Reflection
Imports EnvDTE

<System.Runtime.InteropServices.Guid("7A8FA42C-43D0-43b9-8936-C96F71C19671")> _
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class CAsmData
    Implements _CAsmData

    Public Sub New()
        MyBase.new()
    End Sub


    Public Function GetAssemblyName(ByVal sAssemblyFile As String) As String Implements _CAsmData.GetAssemblyName

        Dim objDomain As AppDomain = Nothing

        Try
            ' The child domain's base folder is this assembly's folder, so it can resolve CAsmData
            ' in order to run the callback.
            objDomain = AppDomain.CreateDomain("CAsmData", Nothing, New AppDomainSetup With {.ApplicationBase = IO.Path.GetDirectoryName(GetType(CAsmData).Assembly.Location)})
            objDomain.SetData("AssemblyFile", sAssemblyFile)
            objDomain.DoCallBack(AddressOf ReadAssemblyName)

            Return DirectCast(objDomain.GetData("AssemblyName"), String)

        Catch ex As Exception

            ' Any failure yields an empty string, including a load error or an assembly that
            ' defines no types.
            Return ""

        Finally

            If objDomain IsNot Nothing Then AppDomain.Unload(objDomain)

        End Try

    End Function

    Private Shared Sub ReadAssemblyName()

        Dim objAsm As Assembly
        Dim myTypes() As Type
        Dim objDomain As AppDomain = AppDomain.CurrentDomain

        objAsm = Assembly.LoadFrom(DirectCast(objDomain.GetData("AssemblyFile"), String))

        'Retrieve the list of types defined in this assembly.
        myTypes = objAsm.GetTypes

        'get rootnamespace
        objDomain.SetData("AssemblyName", myTypes(0).Namespace)

    End Sub

    Public Function GetTypeFullName(ByVal prjX As Project, ByVal sType As String) As String Implements _CAsmData.GetTypeFullName

        Return ""

    End Function

    Public Sub GCCollect() Implements _CAsmData.GCCollect

        GC.Collect()

    End Sub


End Class
