Imports System.IO
Imports System.Reflection
Imports SyvoRix.CodeSMART2008_2K5.ErrorHandling
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports VisualStudioStandIn
Imports Xunit

''' <summary>
''' Part 025 (SyvoRix.CodeSMART2008_2K5.ErrorHandling): 'Try...Catch' blocks and line numbers, on a source file in the
''' stand-in IDE, with the team database made from its template. The commands that the licence check guards are
''' started behind it: the bulk processor's member scope, and the error handling component as ErrorHandling joins it.
''' </summary>
Public Class SyvoRixCodeSMART20082K5ErrorHandTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temp folder, named with a hex GUID, so instances do not
    ''' share source files or databases. Its last part also names the settings branch, so each test
    ''' instance has its own settings too.
    ''' </summary>
    Private ReadOnly m_sFolder As String = Path.Combine(Path.GetTempPath(), "cs2k5eh_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_oWorkspace As DAO.Workspace
    ''' <summary>
    ''' Both components take this object; the constructor sets gDbCode to Personal.mdb and gDbTeam
    ''' to Team.mdb from the test folder.
    ''' </summary>
    Private ReadOnly m_oDbServer As New DbServer
    ''' <summary>
    ''' Every component here gets this one object twice, as both of its settings arguments. Settings
    ''' that a test saves therefore hold for the rest of that test.
    ''' </summary>
    Private ReadOnly m_oSettings As CyvaTor.CAppSettings
    ''' <summary>
    ''' Every Open call replaces this, so a test that opens a second source works on a new IDE. Dte,
    ''' Lines and the assertions always read the IDE opened last.
    ''' </summary>
    Private m_oIde As StandInIde
    ''' <summary>The texts of the message boxes shown (and answered with their default button).</summary>
    Private ReadOnly m_asMessages As New List(Of String)

    Public Sub New()
        ComStandIns.ComStandIns.Register()
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        ' The flag picks the template: True makes Team.mdb, as the Globals tests show. Both
        ' databases must exist in the folder before they are opened just below.
        Utils.CreateDatabaseFromDtd(False, sTemplates, m_sFolder)
        Utils.CreateDatabaseFromDtd(True, sTemplates, m_sFolder)
        ' The workspace has to exist before either database can be opened through it.
        m_oWorkspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        m_oDbServer.gDbCode = m_oWorkspace.OpenDatabase(Path.Combine(m_sFolder, "Personal.mdb"))
        m_oDbServer.gDbTeam = m_oWorkspace.OpenDatabase(Path.Combine(m_sFolder, "Team.mdb"))
        ' A settings branch of its own: every insertion setting starts as its default.
        m_oSettings = New CyvaTor.CAppSettings
        ' Dispose deletes the registry branch that matches these names. No insertion setting has
        ' been saved yet, so each one reads as its default.
        m_oSettings.Init("SyvoRix Tests", Path.GetFileName(m_sFolder))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Passing False means no exception when the branch was never written, for example in a
        ' test that saved no setting.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\SyvoRix Tests\" & Path.GetFileName(m_sFolder), False)
    End Sub

    Private ReadOnly Property Dte As EnvDTE.DTE
        Get
            ' Open has to run first: before it, m_oIde is Nothing and this getter throws.
            Return CType(m_oIde.Dte, EnvDTE.DTE)
        End Get
    End Property

    ''' <summary>
    ''' Opens the source in a project of the folder's files of its language, with the caret at "|" or the selection from
    ''' "[" to "]" (the marks taken out).
    ''' </summary>
    Private Sub Open(ByVal sFileName As String, ByVal sSource As String)
        ' The source is split on CRLF only, so every source given to Open must use vbCrLf line
        ' breaks.
        Dim asLines() As String = sSource.Split({vbCrLf}, StringSplitOptions.None)
        Dim oAt = Function(c As Char) As Integer()
                      Dim iLine As Integer = Array.FindIndex(asLines, Function(l) l.Contains(c))
                      If iLine < 0 Then Return Nothing
                      Dim iColumn As Integer = asLines(iLine).IndexOf(c) + 1
                      asLines(iLine) = asLines(iLine).Remove(iColumn - 1, 1)
                      Return {iLine + 1, iColumn}
                  End Function
        Dim aiCaret() As Integer = oAt("|"c), aiFrom() As Integer = oAt("["c), aiTo() As Integer = oAt("]"c)
        Dim sFile As String = Path.Combine(m_sFolder, sFileName)
        ' The file is written without its marks and overwrites any earlier file of that name,
        ' since some tests call Open more than once.
        File.WriteAllText(sFile, String.Join(vbCrLf, asLines))
        Dim sProject As String = Path.Combine(m_sFolder, "Shop" & If(sFileName.EndsWith(".vb"), ".vbproj", ".csproj"))
        ' Every file in the folder with the same extension becomes a Compile item. So a file
        ' written before Open, such as Till.vb in the last test, belongs to the project without
        ' being opened.
        File.WriteAllText(sProject, "<Project Sdk=""Microsoft.NET.Sdk""><ItemGroup>" & _
                          String.Concat(Directory.GetFiles(m_sFolder, "*" & Path.GetExtension(sFileName)).Select(Function(f) "<Compile Include=""" & Path.GetFileName(f) & """ />")) & "</ItemGroup></Project>")
        ' The IDE is opened on the project first, then on the document, and only then is the caret
        ' or selection set, because both act on the active document.
        m_oIde = StandInIde.Open(sProject)
        m_oIde.OpenDocument(sFile)
        ' A "[" mark wins over a caret mark. It must come with a matching "]", or aiTo is Nothing
        ' here.
        If aiFrom IsNot Nothing Then
            m_oIde.Select(aiFrom(0), aiFrom(1), aiTo(0), aiTo(1))
        ElseIf aiCaret IsNot Nothing Then
            m_oIde.MoveTo(aiCaret(0), aiCaret(1))
        End If
    End Sub

    ''' <summary>Runs the action while a timer answers each message box with its default button.</summary>
    Private Sub Run(ByVal oAction As Action)
        ' The Tick handler runs while a modal message box pumps messages. That is how a box raised
        ' inside oAction gets recorded and closed, and how the action goes on.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 ' The list is copied first, because Close changes
                                 ' Application.OpenForms while it is being walked.
                                 For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     If frm.GetType().Name = "MessageBoxForm" AndAlso frm.Visible Then
                                         ' The box's text is read from its private msgbox_text
                                         ' field by reflection, so tests can count the boxes and
                                         ' check their wording afterwards.
                                         m_asMessages.Add(CStr(frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
                                         frm.Close()
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Try
            oAction()
        Finally
            ' The timer is disposed in Finally, so no tick outlives Run, even when the action
            ' throws.
            tmr.Dispose()
        End Try
    End Sub

    ''' <summary>A scope of the bulk processor (0 the member, 5 the class, 1 the file), entered behind the licence check of its commands.</summary>
    Private Sub BulkInScope(ByVal sMethod As String, Optional ByVal iScope As Short = 0)
        ' Nothing is passed for the add-in argument. The processor gets the same settings and
        ' database objects as the other components.
        Dim oBulk As New BulkProcessor(Dte, Nothing, m_oSettings, m_oSettings, m_oDbServer)
        ' The method is found by name among the non-public instance methods and is given the scope
        ' boxed as a Short. Any exception it throws arrives wrapped in a
        ' TargetInvocationException. The tests use 3 for every file of the project.
        Run(Sub() GetType(BulkProcessor).GetMethod(sMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oBulk, {iScope}))
    End Sub

    ''' <summary>The error handling component as ErrorHandling creates and starts it.</summary>
    Private Sub WithComponent(ByVal oAction As Action(Of AxCsEHNet2K5.CEH))
        Dim oEH As New AxCsEHNet2K5.CEH
        ' Init gets both databases directly. Shutdown runs only when Run returns without throwing.
        oEH.Init(Dte, Nothing, m_oSettings, m_oSettings, m_oDbServer.gDbCode, m_oDbServer.gDbTeam)
        Run(Sub() oAction(oEH))
        oEH.Shutdown()
    End Sub

    Private Function Lines() As String()
        ' The text is split on both CRLF and LF, so the check does not depend on which break the
        ' insertion writes. The final line break gives a last "" element, and the expected arrays
        ' end with it.
        Return m_oIde.ActiveText.Split({vbCrLf, vbLf}, StringSplitOptions.None)
    End Function

    ''' <summary>
    ''' The "|" puts the caret inside the body of Order, which is the member that scope 0 acts on.
    ''' Text comparisons strip it out again.
    ''' </summary>
    Private Const VB_ORDER As String = _
        "Public Class Shop" & vbCrLf & _
        "    Public Sub Order(ByVal iCount As Integer)" & vbCrLf & _
        "        Dim iTotal As Integer|" & vbCrLf & _
        "        iTotal = iCount * 2" & vbCrLf & _
        "    End Sub" & vbCrLf & _
        "End Class" & vbCrLf

    <Fact>
    Public Sub MemberTryCatchBlockIsInsertedAndRemovedAgain()
        Open("Shop.vb", VB_ORDER)
        ' The body is indented four more spaces inside the scheme. Each marker comment closes the
        ' line of the scheme text it encloses, which is how removal finds it again.
        BulkInScope("InsertInScope")
        ' The language's default scheme of the team database, within its markers, around the member's body.
        Assert.Equal({"Public Class Shop", "    Public Sub Order(ByVal iCount As Integer)", _
                      "        '<EhHeader>", "        Try'</EhHeader>", _
                      "            Dim iTotal As Integer", "            iTotal = iCount * 2", _
                      "        '<EhFooter>", "        Catch ex As Exception", "            MsgBox(ex.Message)", "        End Try'</EhFooter>", _
                      "    End Sub", "End Class", ""}, Lines())
        BulkInScope("RemoveFromScope")
        ' Removal must give back the exact original text, indentation and final line break
        ' included.
        Assert.Equal(VB_ORDER.Replace("|", ""), m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub SelectionIsEnclosedInTheDefaultTryCatch()
        ' The caret mark is dropped and only the second statement is bracketed, so the selection
        ' covers exactly that line.
        Open("Shop.vb", VB_ORDER.Replace("Integer|", "Integer").Replace("        iTotal = iCount * 2", "        [iTotal = iCount * 2]"))
        WithComponent(Sub(oEH) oEH.EncloseSelectionInTryCatchEx(False))
        Assert.Equal({"Public Class Shop", "    Public Sub Order(ByVal iCount As Integer)", "        Dim iTotal As Integer", _
                      "        Try", "            iTotal = iCount * 2", "        Catch ex As Exception", "            MsgBox(ex.Message)", "        End Try", _
                      "    End Sub", "End Class", ""}, Lines())
    End Sub

    <Fact>
    Public Sub EachSelectedLineIsEnclosedInItsOwnTryCatch()
        Open("Shop.vb", VB_ORDER.Replace("Integer|", "Integer").Replace("        Dim iTotal", "        [Dim iTotal").Replace("* 2", "* 2]"))
        WithComponent(Sub(oEH) oEH.EncloseEachLineInTryCatch(False))
        ' Skip(2) passes over the class and Sub lines. Each selected line gets its own block, in
        ' source order, and unlike the bulk insertion these blocks carry no marker comments.
        Assert.Equal({"        Try", "            Dim iTotal As Integer", "        Catch ex As Exception", "            MsgBox(ex.Message)", "        End Try", _
                      "        Try", "            iTotal = iCount * 2", "        Catch ex As Exception", "            MsgBox(ex.Message)", "        End Try", _
                      "    End Sub"}, Lines().Skip(2).Take(11))
    End Sub

    <Fact>
    Public Sub LineNumbersAreInsertedInTheMemberAndRemovedAgain()
        Open("Shop.vb", VB_ORDER)
        Dim oEH As New ErrorHandling(Dte, Nothing, m_oSettings, m_oSettings, m_oDbServer, Nothing)
        ' Numbers start at 10 and go up in tens. Each one is written as "n:" at column 1, in front
        ' of the line's original indentation, and removal restores the text exactly.
        oEH.InsertLineNumbersUnattended()
        Assert.Equal({"10:        Dim iTotal As Integer", "20:        iTotal = iCount * 2", "    End Sub"}, Lines().Skip(2).Take(3))
        oEH.RemoveLineNumbersUnattended()
        Assert.Equal(VB_ORDER.Replace("|", ""), m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub NoMemberAtTheCaretOrNoSelectionChangesNothing()
        ' The caret sits on a field, so member scope finds no member to act on.
        Dim sSource As String = "Public Class Shop" & vbCrLf & "    Private m_iCount As Integer|" & vbCrLf & "End Class" & vbCrLf
        Open("Shop.vb", sSource)
        BulkInScope("InsertInScope")
        Assert.Equal(sSource.Replace("|", ""), m_oIde.ActiveText)
        ' Enclosing needs lines selected: the status bar says so.
        WithComponent(Sub(oEH) oEH.EncloseSelectionInTryCatchEx(False))
        Assert.Equal(sSource.Replace("|", ""), m_oIde.ActiveText)
        ' Open set only a caret, so no lines are selected and the command reports this in the
        ' status bar instead of a message box.
        Assert.Equal("Select the code to enclose in 'Try...Catch' first.", m_oIde.StatusBar.Text)
    End Sub
    <Fact>
    Public Sub CommandsBehindTheLicenceCheckOnlyWarnWhileItFails()
        ' There is a selection, so only the licence check can stop the command.
        Open("Shop.vb", VB_ORDER.Replace("        iTotal = iCount * 2", "        [iTotal = iCount * 2]"))
        ' The settings store's last call succeeded (LastApiError 0): the product is not registered.
        Dim oEH As New ErrorHandling(Dte, Nothing, m_oSettings, m_oSettings, m_oDbServer, Nothing)
        Run(Sub() oEH.EncloseSelectionInTryCatch(False))
        Dim oBulk As New BulkProcessor(Dte, Nothing, m_oSettings, m_oSettings, m_oDbServer)
        Run(Sub() oBulk.InsertUnattended())
        Assert.Equal(VB_ORDER.Replace("|", ""), m_oIde.ActiveText)
        ' One warning per command: each one stops at the check and leaves the text unchanged.
        Assert.Equal(2, m_asMessages.Count)
        Assert.All(m_asMessages, Sub(s) Assert.StartsWith("This feature is not available in the unregistered version.", s))
    End Sub

    <Fact>
    Public Sub HandlerMarkersChooseTheSchemeOrKeepTheBlockOut()
        ' A scheme named by the marker above the member wins over the default one.
        Dim rs As DAO.Recordset = m_oDbServer.gDbTeam.OpenRecordset("EHTemplates", DAO.RecordsetTypeEnum.dbOpenTable)
        rs.AddNew()
        ' The new row goes into category 1 and is not the default. It is chosen only because the
        ' marker names it, and {MemberName} in its footer becomes the member's name, "Order".
        rs.Fields("CategID").Value = 1
        rs.Fields("Name").Value = "Logged"
        rs.Fields("Header").Value = "Try"
        rs.Fields("Footer").Value = "Catch ex As Exception" & vbCrLf & "Log(""{MemberName}"", ex)" & vbCrLf & "End Try"
        rs.Fields("Default").Value = False
        rs.Update()
        rs.Close()
        Open("Shop.vb", VB_ORDER.Replace("    Public Sub", "    ' CSEH: <Logged>" & vbCrLf & "    Public Sub"))
        BulkInScope("InsertInScope")
        Assert.Contains("            Log(""Order"", ex)", Lines())
        ' "Skip" above the member, or above its class (the member has none of its own), keeps the block out.
        For Each sSource As String In {VB_ORDER.Replace("    Public Sub", "    ' CSEH: <Skip>" & vbCrLf & "    Public Sub"), "' CSEH: <Skip>" & vbCrLf & VB_ORDER}
            Open("Shop.vb", sSource)
            BulkInScope("InsertInScope")
            Assert.Equal(sSource.Replace("|", ""), m_oIde.ActiveText)
        Next
    End Sub

    <Fact>
    Public Sub InsertingAgainReplacesTheBlockOfTheMember()
        Open("Shop.vb", VB_ORDER)
        BulkInScope("InsertInScope")
        Dim sOnce As String = m_oIde.ActiveText
        ' A second run must give the same text: the marked block is replaced rather than nested
        ' inside the first one.
        BulkInScope("InsertInScope")
        Assert.Equal(sOnce, m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub MembersTheSettingsOrAnOnErrorHandlerLeaveOutGetNoBlock()
        ' Routines that are no entry points are left out; a routine that handles an event still gets its block.
        m_oSettings.SaveSetting(TryCatchSettings.S_EH_REGKEY, "InsertInNonEntryPointRoutines", 0)
        Open("Shop.vb", VB_ORDER)
        BulkInScope("InsertInScope")
        Assert.Equal(VB_ORDER.Replace("|", ""), m_oIde.ActiveText)
        ' A Handles clause is the only change, and it is enough for the member to get its block
        ' again.
        Open("Shop.vb", VB_ORDER.Replace("As Integer)", "As Integer) Handles Me.Ordered"))
        BulkInScope("InsertInScope")
        Assert.Contains("        Try'</EhHeader>", Lines())
        ' A body with its own On Error handler is left out whatever the settings.
        m_oSettings.SaveSetting(TryCatchSettings.S_EH_REGKEY, "InsertInNonEntryPointRoutines", 1)
        Dim sSource As String = VB_ORDER.Replace("        Dim iTotal", "        On Error Resume Next" & vbCrLf & "        Dim iTotal")
        Open("Shop.vb", sSource)
        BulkInScope("InsertInScope")
        Assert.Equal(sSource.Replace("|", ""), m_oIde.ActiveText)
        ' None of the three runs raised a message box.
        Assert.Empty(m_asMessages)
    End Sub

    <Fact>
    Public Sub CSharpMemberOnOneLineIsSplitAndGetsItsBlock()
        ' Order is written on a single line with the caret inside its braces. Save is a second
        ' one-line member that the caret is not in.
        Dim sSource As String = "public class Shop" & vbCrLf & "{" & vbCrLf & "    public void Order() { Save();| }" & vbCrLf & "    void Save() { }" & vbCrLf & "}" & vbCrLf
        Open("Shop.cs", sSource)
        BulkInScope("InsertInScope")
        ' Lines are trimmed and blank ones dropped, so the check does not depend on the
        ' indentation or blank lines the split produces.
        Dim asLines() As String = Lines().Select(Function(l) l.Trim()).Where(Function(l) l.Length > 0).ToArray()
        Assert.Equal({"public class Shop", "{", "public void Order()", "{", "//<EhHeader>", "try", "{//</EhHeader>", "Save();", _
                      "//<EhFooter>", "}", "catch (Exception ex)", "{", "MessageBox.Show(ex.Message);", "}//</EhFooter>", "}", _
                      "void Save() { }", "}"}, asLines)
        BulkInScope("RemoveFromScope")
        ' No marker line is left after removal, yet the body's statement survives.
        Assert.DoesNotContain(Lines(), Function(l) l.Contains("Eh"))
        Assert.Contains("Save();", Lines().Select(Function(l) l.Trim()))
    End Sub

    <Fact>
    Public Sub HandlerMarkerIsWrittenAboveTheMemberInPlaceOfAnOldOne()
        Open("Shop.vb", VB_ORDER.Replace("    Public Sub", "    ' CSEH: <Standard>" & vbCrLf & "    ' Orders the goods." & vbCrLf & "    Public Sub"))
        ' The handler works on the team database directly, with a fresh TryCatchSettings of its
        ' own.
        Dim oHandler As New TryCatchHandler(Dte, m_oDbServer.gDbTeam, New TryCatchSettings())
        Run(Sub() oHandler.InsertHandler(Nothing, "Logged", "VB"))
        ' The old "<Standard>" marker is replaced where it stood, and the ordinary comment below
        ' it is kept.
        Assert.Equal({"Public Class Shop", "    ' CSEH: <Logged>", "    ' Orders the goods.", "    Public Sub Order(ByVal iCount As Integer)"}, Lines().Take(4))
    End Sub
    <Fact>
    Public Sub EveryMemberOfTheClassOrFileGetsItsBlockAndLosesItAgain()
        ' A second member, Total, is added after Order with a blank line between them; the caret
        ' stays in Order.
        Dim sSource As String = VB_ORDER.Replace("    End Sub" & vbCrLf, "    End Sub" & vbCrLf & vbCrLf & "    Public Function Total() As Integer" & vbCrLf & "        Return 2" & vbCrLf & "    End Function" & vbCrLf)
        ' Scope 5 and then scope 1, each on a freshly rewritten file, so the second pass starts
        ' from clean text.
        For Each iScope As Short In {5, 1}
            Open("Shop.vb", sSource)
            BulkInScope("InsertInScope", iScope)
            ' One marked block per member: two members, so two headers.
            Assert.Equal(2, Lines().Count(Function(l) l.Trim() = "Try'</EhHeader>"))
            BulkInScope("RemoveFromScope", iScope)
            Assert.Equal(sSource.Replace("|", ""), m_oIde.ActiveText)
        Next
    End Sub
    <Fact>
    Public Sub TemplatesManagerSavesTheSchemeThatTheNextBlockUses()
        Open("Shop.vb", VB_ORDER)
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 ' The tick looks for the templates dialog by its Name and does
                                 ' nothing until it is visible.
                                 Dim frm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = "FTryCatchTemplates" AndAlso f.Visible)
                                 If frm Is Nothing Then Return
                                 ' The timer stops before the form is edited, so the footer is set
                                 ' and OK is clicked only once.
                                 tmr.Stop()
                                 frm.Controls.Find("txtFooter", True)(0).Text = "Catch ex As Exception" & vbCrLf & "Log(ex)" & vbCrLf & "End Try"
                                 CType(frm.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                             End Sub
        tmr.Start()
        Dim oEH As New ErrorHandling(Dte, Nothing, m_oSettings, m_oSettings, m_oDbServer, Nothing)
        oEH.OpenTryCatchTemplatesManager()
        tmr.Dispose()
        ' The next insertion picks up the footer saved through the dialog, which shows the edit
        ' reached the default scheme.
        BulkInScope("InsertInScope")
        Assert.Contains("            Log(ex)", Lines())
    End Sub
    <Fact>
    Public Sub EveryFileOfTheProjectGetsItsBlocksAlsoWhenNotOpen()
        ' Till.vb is written before Open so the project lists it, but it is never opened in the
        ' IDE.
        File.WriteAllText(Path.Combine(m_sFolder, "Till.vb"), "Public Module Till" & vbCrLf & "    Sub Open()" & vbCrLf & "        Beep()" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf)
        Open("Shop.vb", VB_ORDER)
        BulkInScope("InsertInScope", 3)
        Assert.Contains("        Try'</EhHeader>", Lines())
        ' The run reports each file it changed in the named output pane, by project and file.
        Assert.Contains("Inserted try..catch member blocks in: Shop\Till.vb", m_oIde.OutputText("CodeSMART"))
        ' The file that the run opened stays open with its changes, for the user to see.
        m_oIde.OpenDocument(Path.Combine(m_sFolder, "Till.vb"))
        ' Opening Till.vb shows the changed text that the run left in it.
        Assert.Contains("        Try'</EhHeader>", Lines())
    End Sub
End Class
