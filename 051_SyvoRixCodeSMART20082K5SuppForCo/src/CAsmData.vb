Option Explicit On
Option Strict On

Imports System
Imports System.Reflection
Imports EnvDTE

''' <summary>
''' With no class interface, COM callers reach this class only through _CAsmData.
''' </summary>
<System.Runtime.InteropServices.Guid("7A8FA42C-43D0-43b9-8936-C96F71C19671")> _
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class CAsmData
    Implements _CAsmData

    Public Sub New()
        MyBase.new()
    End Sub


    Public Function GetAssemblyName(ByVal sAssemblyFile As String) As String Implements _CAsmData.GetAssemblyName

        Dim objAsm As Assembly
        Dim myTypes() As Type

        ' Any failure, including an assembly with no types, returns an empty string. A type
        ' outside any namespace returns Nothing instead.
        Try
            objAsm = Assembly.LoadFrom(sAssemblyFile)

            'Retrieve the list of types defined in this assembly.
            myTypes = objAsm.GetTypes

            'get rootnamespace
            Return myTypes(0).Namespace

        Catch ex As Exception

            Return ""

        End Try

    End Function

    Public Function GetTypeFullName(ByVal prjX As Project, ByVal sType As String) As String Implements _CAsmData.GetTypeFullName

        ' Always empty, whatever project or type name is passed.
        Return ""

    End Function

    Public Sub GCCollect() Implements _CAsmData.GCCollect

        GC.Collect()

    End Sub


End Class
