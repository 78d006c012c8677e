Imports System.IO
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Proxies
Imports System.Xml
Imports SyvoRix.CodeSMART10.Utility
Imports Xunit

''' <summary>
''' Part 082 (SyvoRix.CodeSMART10.Utility): the XML settings file and the IDE status bar.
''' </summary>
Public Class SyvoRixCodeSMART10UtilityTests

    Private Shared Function NewTempFile() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "cs10util_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Return Path.Combine(sDir, "settings.xml")
    End Function

    <Fact>
    Public Sub SettingsAreSavedToTheFileAndReadBack()
        Dim sFile As String = NewTempFile()
        Dim oSettings As New AppSettingsXml(sFile)
        oSettings.LoadFile()
        oSettings.SaveSetting("Editor", "TabSize", "4")
        oSettings.SaveSetting("Editor", "Font", "Consolas")
        oSettings.SaveFile()

        Dim oReread As New AppSettingsXml(sFile)
        oReread.LoadFile()
        Assert.Equal("4", oReread.GetSetting("EDITOR", "tabsize"))
        Assert.Equal("none", oReread.GetSetting("Editor", "Missing", "none"))
        Dim asSections() As String = Nothing
        Dim asKeys() As String = Nothing
        Assert.Equal(1L, oReread.EnumerateAllSections(asSections))
        Assert.Equal({"editor"}, asSections)
        Assert.Equal(2L, oReread.EnumerateAllKeys("Editor", asKeys))
        Assert.Equal({"tabsize", "font"}, asKeys)
    End Sub

    <Fact>
    Public Sub SettingsFileIsWrittenOnlyWhenSomethingChanged()
        Dim sFile As String = NewTempFile()
        Dim oSettings As New AppSettingsXml(sFile)
        oSettings.LoadFile()
        oSettings.SaveSetting("Editor", "TabSize", "4")
        oSettings.SaveFile()

        ' The same value again leaves the document clean, so SaveFile writes nothing.
        oSettings.SaveSetting("editor", "tabsize", "4")
        File.WriteAllText(sFile, "<sections />")
        oSettings.SaveFile()
        Assert.Equal("<sections />", File.ReadAllText(sFile))

        ' Deleting a key marks it dirty again.
        oSettings.DeleteKey("EDITOR", "TABSIZE")
        oSettings.SaveFile()
        Dim oReread As New AppSettingsXml(sFile)
        oReread.LoadFile()
        Assert.Equal("gone", oReread.GetSetting("editor", "tabsize", "gone"))
        Dim asKeys() As String = Nothing
        Assert.Equal(0L, oReread.EnumerateAllKeys("editor", asKeys))
        Assert.Null(asKeys)

        oReread.DeleteSection("Editor")
        Dim asSections() As String = Nothing
        Assert.Equal(0L, oReread.EnumerateAllSections(asSections))
    End Sub

    <Fact>
    Public Sub MalformedSettingsRaiseSyvoRixExceptionWithTheParserError()
        Dim oSettings As New AppSettingsXml()
        Dim ex = Assert.Throws(Of SyvoRixException)(Sub() oSettings.XmlString = "<sections><section name='a'>")
        Assert.IsType(Of XmlException)(ex.InnerException)

        Dim sFile As String = NewTempFile()
        File.WriteAllText(sFile, "<sections><key>")
        Dim oFromFile As New AppSettingsXml(sFile)
        ex = Assert.Throws(Of SyvoRixException)(Sub() oFromFile.LoadFile())
        Assert.IsType(Of XmlException)(ex.InnerException)
    End Sub

    <Fact>
    Public Sub StatusBarProgressDropsStepsBeyondTheMaximum()
        Dim oBar As New FakeCom(GetType(EnvDTE.StatusBar))
        oBar.Answers("get_Text") = Function(a) "Working"
        Dim oDte As New FakeCom(GetType(EnvDTE80.DTE2))
        oDte.Answers("get_StatusBar") = Function(a) oBar.Proxy

        Dim sb As New IdeStatusBar()
        sb.Init(CType(oDte.Proxy, EnvDTE80.DTE2), 10, "Working")
        sb.Increment(8, "step")
        sb.Increment(3, "too far")
        sb.IncrementOnly(2)
        sb.Clear()
        sb.Increment(1, "after clear")

        Assert.Equal({"set_Text(Working)", "Progress(True,step,8,10)", "get_Text()",
                      "Progress(True,Working,10,10)", "Progress(False,,0,0)", "Clear()"}, oBar.Calls)
    End Sub

End Class

''' <summary>
''' Test double for an EnvDTE interface: answers the members named in Answers, records every call
''' as Name(args), and throws NotImplementedException for the rest.
''' </summary>
Friend Class FakeCom
    Inherits RealProxy
    Implements IRemotingTypeInfo

    Public ReadOnly Answers As New Dictionary(Of String, Func(Of Object(), Object))
    Public ReadOnly Calls As New List(Of String)
    Public ReadOnly Proxy As Object

    Public Sub New(ByVal t As Type)
        MyBase.New(t)
        Proxy = GetTransparentProxy()
    End Sub

    ' One double stands for all the interfaces of an element (CodeElement, CodeClass, ...).
    Public Function CanCastTo(ByVal fromType As Type, ByVal o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
        Return fromType.IsInterface
    End Function

    Public Property TypeName As String Implements IRemotingTypeInfo.TypeName

    Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
        Dim mc = DirectCast(msg, IMethodCallMessage)
        If mc.MethodBase.DeclaringType Is GetType(Object) Then
            Dim oRet As Object = If(mc.MethodName = "Equals", CObj(mc.Args(0) Is Proxy), If(mc.MethodName = "GetHashCode", CObj(GetHashCode()), GetProxiedType().Name))
            Return New ReturnMessage(oRet, Nothing, 0, mc.LogicalCallContext, mc)
        End If
        Calls.Add(mc.MethodName & "(" & String.Join(",", mc.InArgs) & ")")
        Dim f As Func(Of Object(), Object) = Nothing
        If Answers.TryGetValue(mc.MethodName, f) Then
            Dim args() As Object = mc.Args
            Dim ret As Object = f(args)
            Return New ReturnMessage(ret, args, args.Length, mc.LogicalCallContext, mc)
        End If
        If mc.MethodName.StartsWith("get_") Then
            Return New ReturnMessage(New NotImplementedException(mc.MethodName), mc)
        End If
        Return New ReturnMessage(Nothing, Nothing, 0, mc.LogicalCallContext, mc)
    End Function

End Class
