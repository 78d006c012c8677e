Imports System.IO
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Proxies
Imports System.Xml
Imports SyvoRix.CodeSMART10.Utility
Imports Xunit

''' <summary>
''' Part 082 (SyvoRix.CodeSMART10.Utility): the XML settings file, the IDE status bar and support
''' checks, the null and file helpers.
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

    <Fact>
    Public Sub SourceCodeIsSupportedOnlyForVisualBasicOrCSharpDocuments()
        Dim oDte As New FakeCom(GetType(EnvDTE80.DTE2))
        Dim dte = CType(oDte.Proxy, EnvDTE80.DTE2)
        oDte.Answers("get_ActiveDocument") = Function(a) Nothing
        Assert.Throws(Of IdeSupport.NoActiveDocumentException)(
            Function() IdeSupport.IsSourceCodeSupported(dte, IdeSupport.ESourceCodeType.esctVBasicOrCSharp))

        Dim sLanguage As String = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
        Dim oModel As New FakeCom(GetType(EnvDTE.FileCodeModel))
        oModel.Answers("get_Language") = Function(a) sLanguage
        Dim oItem As New FakeCom(GetType(EnvDTE.ProjectItem))
        oItem.Answers("get_FileCodeModel") = Function(a) oModel.Proxy
        Dim oDoc As New FakeCom(GetType(EnvDTE.Document))
        oDoc.Answers("get_ProjectItem") = Function(a) oItem.Proxy
        oDte.Answers("get_ActiveDocument") = Function(a) oDoc.Proxy
        Assert.True(IdeSupport.IsSourceCodeSupported(dte, IdeSupport.ESourceCodeType.esctVBasicOrCSharp))

        sLanguage = "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}"
        Assert.False(IdeSupport.IsSourceCodeSupported(dte, IdeSupport.ESourceCodeType.esctVBasicOrCSharp))

        ' A document without a code model is not supported.
        oItem.Answers.Remove("get_FileCodeModel")
        Assert.False(IdeSupport.IsSourceCodeSupported(dte, IdeSupport.ESourceCodeType.esctVBasicOrCSharp))
    End Sub

    <Fact>
    Public Sub NullHandlerReplacesOnlyDBNull()
        Dim nh As New NullHandler()
        Assert.Equal(7, nh.NVLInt(DBNull.Value, 7))
        Assert.Equal("fallback", nh.NVLStr(DBNull.Value, "fallback"))
        Assert.Equal(0, nh.NVLInt(Nothing, 7))
        Assert.Null(nh.NVL(Nothing, "fallback"))
        Assert.Throws(Of OverflowException)(Function() nh.NVLByte(300))
    End Sub

    <Fact>
    Public Sub FileNamesAndLinesAreSplitAtTheirDelimiters()
        Dim u As New Utils()
        Assert.Equal("b.vb", u.GetJustFileName("C:\a\b.vb"))
        Assert.Equal("", u.GetLastSubstring("C:\a\", "\"))
        Assert.Equal("plain", u.GetLastSubstring("plain", "\"))
        Assert.Equal("C:", u.GetFirstSubstring("C:\a\b.vb", "\"))
        Assert.Equal("", u.GetFirstSubstring("plain", "\"))
        Assert.Equal("a" & vbCrLf, u.StripCrLf("a" & vbCrLf & vbCrLf))
        Assert.Equal("a" & vbLf, u.StripCrLf("a" & vbLf))
        Assert.Equal("abc", u.StripStringTerminator("abc" & vbNullChar & "xx"))

        Dim sFile As String = NewTempFile()
        File.WriteAllText(sFile, "")
        Dim fi As New SyvoRix.CodeSMART10.Utility.FileInfo()
        Assert.True(fi.FileExists(sFile))
        Assert.False(fi.FileExists(Path.GetDirectoryName(sFile)))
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
