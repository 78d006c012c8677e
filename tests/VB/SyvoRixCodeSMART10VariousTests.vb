Imports System.IO
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Various.SubsystemAutoText
Imports SyvoRix.CodeSMART10.Various.SubsystemDifferences
Imports VisualStudioStandIn
Imports Xunit

''' <summary>
''' Part 046 (SyvoRix.CodeSMART10.Various) on the stand-in IDE: AutoText over the personal database made from its
''' template, and the differences viewer over the stand-in of its COM component.
''' </summary>
Public Class SyvoRixCodeSMART10VariousTests

    Private Const S_VB As String = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"

    ''' <summary>
    ''' A settings store as the add-in hands it in (HKCU or HKLM), kept in memory.
    ''' </summary>
    Private NotInheritable Class Settings
        Implements DraraRen.CAppSettings

        Public ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Property RootKey As DraraRen.ESettingsRoot Implements DraraRen._CAppSettings.RootKey
        Public Property MainBranch As String Implements DraraRen._CAppSettings.MainBranch
        Public Property CompanyName As String Implements DraraRen._CAppSettings.CompanyName
        Public Property AppName As String Implements DraraRen._CAppSettings.AppName

        Public ReadOnly Property LastApiError As Integer Implements DraraRen._CAppSettings.LastApiError
            Get
                Return 0
            End Get
        End Property

        Public Sub Init(ByRef CompanyName As String, ByRef AppName As String) Implements DraraRen._CAppSettings.Init
        End Sub

        Public Function GetSetting(ByRef Section As String, ByRef Key As String, Optional ByRef [Default] As Object = Nothing) As Object Implements DraraRen._CAppSettings.GetSetting
            Dim oValue As Object = Nothing
            Return If(Values.TryGetValue(Section & "\" & Key, oValue), oValue, [Default])
        End Function

        Public Sub SaveSetting(ByRef Section As String, ByRef Key As String, ByRef Setting As Object) Implements DraraRen._CAppSettings.SaveSetting
            Values(Section & "\" & Key) = Setting
        End Sub
    End Class

    Private Shared Function NewFolder() As String
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), "cs10various_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sFolder)
        Return sFolder
    End Function

    ''' <summary>
    ''' The personal database made from its template beside the add-in, with one more VB item of two lines.
    ''' </summary>
    Private Shared Function NewDbServer() As DbServer
        Dim sDest As String = NewFolder()
        Assert.True(Utils.CreateDatabaseFromDtd(False, Path.GetDirectoryName(GetType(Utils).Assembly.Location), sDest))
        Dim ws As DAO.Workspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        Dim db As DAO.Database = ws.OpenDatabase(Path.Combine(sDest, "Personal.mdb"))
        Dim rs As DAO.Recordset = db.OpenRecordset("MacroDefs", DAO.RecordsetTypeEnum.dbOpenTable)
        rs.AddNew()
        rs.Fields("LangID").Value = 1
        rs.Fields("Alias").Value = "ife"
        rs.Fields("Code").Value = "If  Then" & vbCrLf & "End If"
        rs.Fields("Enabled").Value = True
        rs.Update()
        rs.Close()
        Dim oServer As New DbServer
        oServer.gDbCode = db
        Return oServer
    End Function

    Private Shared Function OpenIde(ByVal sFileName As String, ByVal sText As String) As StandInIde
        Dim sFile As String = Path.Combine(NewFolder(), sFileName)
        File.WriteAllText(sFile, sText)
        Return StandInIde.Open(sFile)
    End Function

    Private Shared Function NewAutoText(ByVal ide As StandInIde, ByVal oSettings As Settings) As AutoText
        ComStandIns.ComStandIns.Register()
        Return New AutoText(ide.Dte, Nothing, oSettings, New Settings, NewDbServer(), Nothing, Nothing)
    End Function

    Private Shared Function ActiveTextDocument(ByVal ide As StandInIde) As EnvDTE.TextDocument
        Return CType(ide.Dte.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument)
    End Function

    ''' <summary>
    ''' The word before the caret, looked up as the keyboard handler does, in its document's language; "" where
    ''' nothing expands.
    ''' </summary>
    Private Shared Function BodyAt(ByVal oAutoText As AutoText, ByVal ide As StandInIde, ByVal iLine As Integer, ByVal iColumn As Integer) As String
        ide.MoveTo(iLine, iColumn)
        If Not oAutoText.GetLastWordEx(ActiveTextDocument(ide)) Then Return Nothing
        Return oAutoText.GetAutoTextBodyIfAny(ide.Dte.ActiveDocument, 0)
    End Function

    <Fact>
    Public Sub AutoTextExpandsTheAliasBeforeTheCaretIndentedAsItsLine()
        Dim ide = OpenIde("Module1.vb", "Module Module1" & vbCrLf & "    Sub Main()" & vbCrLf & "        ife" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf)
        Dim oAutoText = NewAutoText(ide, New Settings)

        ide.MoveTo(3, 12)
        Assert.True(oAutoText.GetLastWordEx(ActiveTextDocument(ide)))
        Assert.Equal("ife", oAutoText.LastWord)
        Dim iMacroID As Integer
        Dim sBody As String = oAutoText.GetAutoTextBodyIfAny(ide.Dte.ActiveDocument, iMacroID)
        Assert.True(iMacroID > 0)
        ' The connector puts the formatted body in place of the alias.
        Dim sCode As String = oAutoText.FormatCodeStringEx(sBody)
        Dim ep As EnvDTE.EditPoint = ActiveTextDocument(ide).Selection.ActivePoint.CreateEditPoint()
        ep.Delete(-oAutoText.LastWord.Length)
        ep.Insert(sCode)

        Assert.Equal("Module Module1" & vbCrLf & "    Sub Main()" & vbCrLf & "        If  Then" & vbCrLf & "        End If" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf, ide.ActiveText)
    End Sub

    <Fact>
    Public Sub AutoTextExpandsOnlyAKnownWholeWordOutsideStringsAndCommentsOfItsLanguage()
        Dim sText As String = "Module Module1" & vbCrLf & _
                              "    Sub Main()" & vbCrLf & _
                              "        msgx" & vbCrLf & _
                              "        MSG" & vbCrLf & _
                              "        s = ""a msg" & vbCrLf & _
                              "        ' see msg" & vbCrLf & _
                              "        msgbox" & vbCrLf & _
                              "    End Sub" & vbCrLf & _
                              "End Module" & vbCrLf
        Dim ide = OpenIde("Module1.vb", sText)
        Dim oAutoText = NewAutoText(ide, New Settings)

        ' An unknown word has no body; the alias is found in any case.
        Assert.Equal("", BodyAt(oAutoText, ide, 3, 13))
        Assert.Equal("MsgBox("""")", BodyAt(oAutoText, ide, 4, 12))
        ' Inside a string nothing is read; in a comment nothing expands while AutoText is off there.
        Assert.Null(BodyAt(oAutoText, ide, 5, 21))
        Assert.Equal("", BodyAt(oAutoText, ide, 6, 18))
        ' The caret in the middle of a word reads no word.
        Assert.Null(BodyAt(oAutoText, ide, 7, 12))

        ' Allowed in comments, the same alias expands there.
        Dim oSettings As New Settings
        oSettings.Values("AutoText\AllowInComments") = 1
        Dim oInComments = NewAutoText(ide, oSettings)
        Assert.Equal("MsgBox("""")", BodyAt(oInComments, ide, 6, 18))

        ' In a C# document the same alias gives the C# item.
        Dim ideCs = OpenIde("Class1.cs", "class C {" & vbCrLf & "  void M() {" & vbCrLf & "    msg" & vbCrLf & "  }" & vbCrLf & "}" & vbCrLf)
        Assert.Equal("MessageBox.Show("""");", BodyAt(NewAutoText(ideCs, New Settings), ideCs, 3, 8))
    End Sub

    Private Shared Function DifferencesWindow() As Form
        For Each oForm As Form In Application.OpenForms
            If oForm.Name = "ShowDiff" Then Return oForm
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub DifferencesShowTheSavedAndTheEditedVersionsOfTheActiveFile()
        ComStandIns.ComStandIns.Register()
        Dim ide = OpenIde("Class1.cs", "class C" & vbCrLf & "{" & vbCrLf & "    int a;" & vbCrLf & "}" & vbCrLf)
        ide.Select(3, 9, 3, 10)
        ide.Type("b")

        Dim oDifferences As New Differences(ide.Dte, New Settings)
        oDifferences.Init()
        Dim oWindow As Form = DifferencesWindow()
        Assert.NotNull(oWindow)
        Dim asLines = CType(oWindow.Controls("lstDifferences"), ListBox).Items.Cast(Of String)().ToArray()
        Assert.Equal({"  class C", "  {", "-     int a;", "+     int b;", "  }"}, asLines)

        oDifferences.Shutdown()
        Assert.Null(DifferencesWindow())
        ' A second shutdown, and one before any Init, do nothing; with no document there is nothing to compare.
        oDifferences.Shutdown()
        Dim oNothingOpen As New Differences(StandInIde.Open(NewFolder()).Dte, New Settings)
        oNothingOpen.Shutdown()
        oNothingOpen.Init()
        Assert.Null(DifferencesWindow())
    End Sub

End Class
