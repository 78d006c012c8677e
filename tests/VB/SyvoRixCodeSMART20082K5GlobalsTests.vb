Imports System.IO
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports Microsoft.VisualStudio.CommandBars
Imports StandInIde = VisualStudioStandIn.StandInIde
Imports ComObject = VisualStudioStandIn.ComObject
Imports Xunit

''' <summary>
''' Part 026 (SyvoRix.CodeSMART2008_2K5.Globals): the result pane menu, the code line helpers the
''' code tools rest on, generated comments, type names and the new database from its template.
''' </summary>
Public Class SyvoRixCodeSMART20082K5GlobalsTests

    ''' <summary>
    ''' Buttons owned by the add-in with this ProgID count as its own; the button named "Tool"
    ''' belongs to another add-in.
    ''' </summary>
    Private Const PROG_ID As String = "AxtCs2008_2K5.Connect"

    <Fact>
    Public Sub ResultPaneMenuShowsOnlyTheCurrentPanesCommandsAndSharedOnes()
        Dim ide As StandInIde = StandInIde.Open(IdeFolder("A.vb", "Module A" & vbCrLf & "End Module" & vbCrLf))
        Dim oAddin As EnvDTE.AddIn = ide.AddAddIn(PROG_ID, Nothing)
        Dim oOther As EnvDTE.AddIn = ide.AddAddIn("Other.Connect", Nothing)
        ' The last argument is True, so the result pane menu is created when it is missing, before
        ' any buttons are added to it.
        Dim oMenu As CommandBar = CmbUtils.GetCommandbar(ide.Dte, CMB_MENU_RESULT_PANE, True)
        Dim lControls As New List(Of CommandBarButton)
        ' Three commands belong to the add-in and "Tool" belongs to the other one. The order here
        ' is the order the assertion below checks.
        For Each sName As String In {"FindTypeRefs", "ResultPane_Clear", "XmlAnalyzer", "Tool"}
            Dim oOwner As EnvDTE.AddIn = If(sName = "Tool", oOther, oAddin)
            CbrButtonInitializer.AddCustomCommand(ide.Dte, oOwner, sName, sName, sName, 0, "")
            lControls.Add(CmbUtils.AddButton(ide.Dte, oOwner, oMenu, sName, sName, sName, EResImage.eciNone))
        Next
        ' Every button is hidden first, so the assertion shows only what SetNewButtonsVisibility
        ' turned back on.
        lControls.ForEach(Sub(c) c.Visible = False)

        ResultPanes.SetNewButtonsVisibility(ide.Dte, oAddin, "FindTypeRefs")

        Assert.Equal("FindTypeRefs", ResultPanes.CurrentPane)
        ' FindTypeRefs is shown as the current pane's command and ResultPane_Clear as a shared
        ' one. XmlAnalyzer stays hidden, while the other add-in's Tool is left visible.
        Assert.Equal({True, True, False, True}, lControls.Select(Function(c) c.Visible))
    End Sub

    <Fact>
    Public Sub CodeLinesLoseTheirCommentAndQuotesTellWhetherAColumnIsInAString()
        ' The comment and the spaces before it are dropped from PureCodeLine, while OriginalLine
        ' keeps the line untouched.
        Dim oLine As Utils.LineInfo = Utils.GetLineWithoutComment("x = 1  ' set x")
        Assert.Equal("x = 1", oLine.PureCodeLine)
        Assert.Equal("x = 1  ' set x", oLine.OriginalLine)
        Assert.Equal("", Utils.GetLineWithoutComment("'").PureCodeLine)
        Assert.Equal("y = 2", Utils.GetLineWithoutComment("y = 2").PureCodeLine)
        ' Matches are counted without overlap, so "aaa" holds "aa" only once.
        Assert.Equal(1L, Utils.StrCount("aaa", "aa"))

        ' A literal opened on the first line of a continued statement still holds column 3 of line 2.
        Dim sFolder As String = IdeFolder("Lines.vb", "s = ""one _" & vbCrLf & "two"" & x" & vbCrLf & "t = ""a"" & y" & vbCrLf)
        Dim ide As StandInIde = StandInIde.Open(Path.Combine(sFolder, "Lines.vb"))
        Dim ep As EnvDTE.EditPoint = CType(ide.Dte.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument).StartPoint.CreateEditPoint()
        Assert.True(Utils.IsInString(ep, 2, 2))
        Assert.False(Utils.IsInString(ep, 2, 8))
        Assert.False(Utils.IsInString(ep, 3, 8))
        Assert.True(Utils.IsInString(ep, 3, 6))
    End Sub

    <Fact>
    Public Sub AStatementContinuedOnTheLastLineEndsThere()
        ' The file ends with a continuation and has no final line break.
        Dim sFolder As String = IdeFolder("Last.vb", "s = 1 _" & vbCrLf & "  + 2 _")
        Dim ide As StandInIde = StandInIde.Open(Path.Combine(sFolder, "Last.vb"))
        Dim ep As EnvDTE.EditPoint = CType(ide.Dte.ActiveDocument.Object("TextDocument"), EnvDTE.TextDocument).StartPoint.CreateEditPoint()
        ' The call runs on a task with a five-second limit, so a loop that never finds the
        ' statement's end fails the test instead of hanging it.
        Assert.True(System.Threading.Tasks.Task.Run(Sub() Utils.InsureItIsValidLine(ep)).Wait(5000))
        Assert.Equal(2, ep.Line)
    End Sub

    <Fact>
    Public Sub GeneratedCommentsUseTheLanguagesDelimiterOnEveryLine()
        ' Each text line sits five spaces after the delimiter. The text's trailing line break adds
        ' no empty comment line.
        Assert.Equal("''' <summary>" & vbCrLf & "'''     A" & vbCrLf & "'''     B" & vbCrLf & "''' </summary>" & vbCrLf,
                     Utils.GetXmlComment("A" & vbCrLf & "B" & vbCrLf, "", True))
        Assert.Equal("/// <summary>" & vbCrLf & "///     S" & vbCrLf & "/// </summary>" & vbCrLf &
                     "/// <remarks>" & vbCrLf & "///     R" & vbCrLf & "/// </remarks>" & vbCrLf,
                     Utils.GetXmlComment("S", "R", False))
        ' Text that is only a line break gives no comment at all.
        Assert.Equal("", Utils.GetXmlComment(vbCrLf, "", True))
        Assert.Equal("// a" & vbCrLf & "// b" & vbCrLf, Utils.GetStdComment("a" & vbCrLf & "b", False))
        ' Empty text still gives one line: the delimiter and a space.
        Assert.Equal("' " & vbCrLf, Utils.GetStdComment("", True))
    End Sub

    <Fact>
    Public Sub PrimitiveTypeNamesMapToSystemTypesPerLanguage()
        ' The name is trimmed before it is looked up. Under "Basic", a C# keyword such as int is
        ' returned unchanged, and an unknown language gives an empty result.
        Assert.Equal("System.Int32", Utils.GetSystemTypeName(" Integer ", "Basic"))
        Assert.Equal("int", Utils.GetSystemTypeName("int", "Basic"))
        Assert.Equal("System.UInt16", Utils.GetSystemTypeName("ushort", "CSharp"))
        Assert.Equal("", Utils.GetSystemTypeName("int", "C++"))
    End Sub

    <Fact>
    Public Sub NewDatabaseIsCopiedFromItsTemplateIntoANewFolder()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "cs2k5glob_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        ' The templates are plain text files; the assertions show they are copied byte for byte,
        ' under the database file names.
        File.WriteAllText(Path.Combine(sDir, "tdat.dtd"), "team template")
        File.WriteAllText(Path.Combine(sDir, "pdat.dtd"), "personal template")
        Dim sDest As String = Path.Combine(sDir, "Databases")

        ' The Databases folder does not exist yet; the call creates it along with Team.mdb.
        Assert.True(Utils.CreateDatabaseFromDtd(True, sDir, sDest))
        Dim sTeam As String = Path.Combine(sDest, "Team.mdb")
        Assert.Equal("team template", File.ReadAllText(sTeam))
        Assert.False(File.Exists(Path.Combine(sDest, "Personal.mdb")))

        ' Here no template folder is given: the call returns False and writes no Personal.mdb.
        Assert.False(Utils.CreateDatabaseFromDtd(False, "", sDest))
        Assert.False(File.Exists(Path.Combine(sDest, "Personal.mdb")))
    End Sub

    <Fact>
    Public Sub NoCompletionListIsVisibleWhereNoIdeWindowExists()
        ' The auto-text and preview jobs act only while IntelliSense's completion list is hidden.
        Assert.False(Utils.IsIntelliTypeVisible())
    End Sub

End Class
