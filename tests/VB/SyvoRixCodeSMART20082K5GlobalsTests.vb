Imports System.IO
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports Xunit

''' <summary>
''' Part 026 (SyvoRix.CodeSMART2008_2K5.Globals): the result pane menu, the code line helpers the
''' code tools rest on, generated comments, type names and the new database from its template.
''' </summary>
Public Class SyvoRixCodeSMART20082K5GlobalsTests

    Private Const PROG_ID As String = "AxtCs2008_2K5.Connect"

    <Fact>
    Public Sub ResultPaneMenuShowsOnlyTheCurrentPanesCommandsAndSharedOnes()
        Dim asCommands() As String = {PROG_ID & ".FindTypeRefs", PROG_ID & ".ResultPane_Clear",
                                      PROG_ID & ".XmlAnalyzer", "Other.Connect.Tool"}
        Dim lControls As New List(Of FakeCom)
        For Each sName As String In asCommands
            lControls.Add(New FakeCom(GetType(Microsoft.VisualStudio.CommandBars.CommandBarControl)))
        Next
        Dim oControls As New FakeCom(GetType(Microsoft.VisualStudio.CommandBars.CommandBarControls))
        oControls.Answers("GetEnumerator") = Function(a) lControls.Select(Function(c) c.Proxy).ToList().GetEnumerator()
        Dim oMenu As New FakeCom(GetType(Microsoft.VisualStudio.CommandBars.CommandBar))
        oMenu.Answers("get_Name") = Function(a) CMB_MENU_RESULT_PANE
        oMenu.Answers("get_Controls") = Function(a) oControls.Proxy
        Dim oOther As New FakeCom(GetType(Microsoft.VisualStudio.CommandBars.CommandBar))
        oOther.Answers("get_Name") = Function(a) "Standard"
        Dim oBars As New FakeCom(GetType(Microsoft.VisualStudio.CommandBars.CommandBars))
        oBars.Answers("GetEnumerator") = Function(a) New List(Of Object) From {oOther.Proxy, oMenu.Proxy}.GetEnumerator()

        ' CommandInfo hands back the control's command as its Guid; Item(Guid, Id) finds it by name.
        Dim oCommands As New FakeCom(GetType(EnvDTE.Commands))
        oCommands.Answers("CommandInfo") = Function(a)
                                               a(1) = asCommands(lControls.FindIndex(Function(c) c.Proxy Is a(0)))
                                               Return Nothing
                                           End Function
        oCommands.Answers("Item") = Function(a)
                                        Dim oCmd As New FakeCom(GetType(EnvDTE.Command))
                                        oCmd.Answers("get_Name") = Function(b) a(0)
                                        Return oCmd.Proxy
                                    End Function
        Dim oDte As New FakeCom(GetType(EnvDTE.DTE))
        oDte.Answers("get_CommandBars") = Function(a) oBars.Proxy
        oDte.Answers("get_Commands") = Function(a) oCommands.Proxy
        Dim oAddin As New FakeCom(GetType(EnvDTE.AddIn))
        oAddin.Answers("get_ProgID") = Function(a) PROG_ID

        ResultPanes.SetNewButtonsVisibility(CType(oDte.Proxy, EnvDTE.DTE), CType(oAddin.Proxy, EnvDTE.AddIn), "FindTypeRefs")

        Assert.Equal("FindTypeRefs", ResultPanes.CurrentPane)
        Assert.Equal({"set_Visible(True)", "set_Visible(True)", "set_Visible(False)", "set_Visible(True)"},
                     lControls.Select(Function(c) c.Calls.Single()))
    End Sub

    <Fact>
    Public Sub CodeLinesLoseTheirCommentAndQuotesTellWhetherAColumnIsInAString()
        Dim oLine As Utils.LineInfo = Utils.GetLineWithoutComment("x = 1  ' set x")
        Assert.Equal("x = 1", oLine.PureCodeLine)
        Assert.Equal("x = 1  ' set x", oLine.OriginalLine)
        Assert.Equal("", Utils.GetLineWithoutComment("'").PureCodeLine)
        Assert.Equal("y = 2", Utils.GetLineWithoutComment("y = 2").PureCodeLine)
        Assert.Equal(1L, Utils.StrCount("aaa", "aa"))

        ' A literal opened on the first line of a continued statement still holds column 3 of line 2.
        Dim asLines() As String = {"s = ""one _", "two"" & x", "t = ""a"" & y"}
        Dim oEp As New FakeCom(GetType(EnvDTE.EditPoint))
        oEp.Answers("GetLines") = Function(a) String.Join(vbCrLf, asLines.Skip(CInt(a(0)) - 1).Take(CInt(a(1)) - CInt(a(0))))
        Dim ep = CType(oEp.Proxy, EnvDTE.EditPoint)
        Assert.True(Utils.IsInString(ep, 2, 2))
        Assert.False(Utils.IsInString(ep, 2, 8))
        Assert.False(Utils.IsInString(ep, 3, 8))
        Assert.True(Utils.IsInString(ep, 3, 6))
    End Sub

    <Fact>
    Public Sub GeneratedCommentsUseTheLanguagesDelimiterOnEveryLine()
        Assert.Equal("''' <summary>" & vbCrLf & "'''     A" & vbCrLf & "'''     B" & vbCrLf & "''' </summary>" & vbCrLf,
                     Utils.GetXmlComment("A" & vbCrLf & "B" & vbCrLf, "", True))
        Assert.Equal("/// <summary>" & vbCrLf & "///     S" & vbCrLf & "/// </summary>" & vbCrLf &
                     "/// <remarks>" & vbCrLf & "///     R" & vbCrLf & "/// </remarks>" & vbCrLf,
                     Utils.GetXmlComment("S", "R", False))
        Assert.Equal("", Utils.GetXmlComment(vbCrLf, "", True))
        Assert.Equal("// a" & vbCrLf & "// b" & vbCrLf, Utils.GetStdComment("a" & vbCrLf & "b", False))
        Assert.Equal("' " & vbCrLf, Utils.GetStdComment("", True))
    End Sub

    <Fact>
    Public Sub PrimitiveTypeNamesMapToSystemTypesPerLanguage()
        Assert.Equal("System.Int32", Utils.GetSystemTypeName(" Integer ", "Basic"))
        Assert.Equal("int", Utils.GetSystemTypeName("int", "Basic"))
        Assert.Equal("System.UInt16", Utils.GetSystemTypeName("ushort", "CSharp"))
        Assert.Equal("", Utils.GetSystemTypeName("int", "C++"))
    End Sub

    <Fact>
    Public Sub NewDatabaseIsCopiedFromItsTemplateIntoANewFolder()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "cs2k5glob_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        File.WriteAllText(Path.Combine(sDir, "tdat.dtd"), "team template")
        File.WriteAllText(Path.Combine(sDir, "pdat.dtd"), "personal template")
        Dim sDest As String = Path.Combine(sDir, "Databases")

        Assert.True(Utils.CreateDatabaseFromDtd(True, sDir, sDest))
        Dim sTeam As String = Path.Combine(sDest, "Team.mdb")
        Assert.Equal("team template", File.ReadAllText(sTeam))
        Assert.False(File.Exists(Path.Combine(sDest, "Personal.mdb")))

        Assert.False(Utils.CreateDatabaseFromDtd(False, "", sDest))
        Assert.False(File.Exists(Path.Combine(sDest, "Personal.mdb")))
    End Sub

    <Fact>
    Public Sub NoCompletionListIsVisibleWhereNoIdeWindowExists()
        ' The auto-text and preview jobs act only while IntelliSense's completion list is hidden.
        Assert.False(Utils.IsIntelliTypeVisible())
    End Sub

End Class
