Imports System.IO
Imports System.Linq
Imports DraraRen
Imports SyvoRix.CodeSMART10.ErrorHandling
Imports StandInIde = VisualStudioStandIn.StandInIde
Imports Xunit

''' <summary>
''' Part 081 (SyvoRix.CodeSMART10.ErrorHandling): the selected code enclosed in the default try..catch template
''' (through the error handling component's stand-in), and the member blocks that BulkProcessor inserts at the
''' caret and removes again, on the stand-in IDE with the team database made from its template and the settings
''' kept by the settings component's stand-in (in Mono's registry). Its windows open on the test's thread, so it runs
''' alone (Mono's Windows Forms hangs with two threads in modal windows at once).
''' </summary>
<Collection("SyvoRixCodeSMART10ErrorHandlingTests")>
Public Class SyvoRixCodeSMART10ErrorHandlingTests
    Implements IDisposable

    ''' <summary>
    ''' The GUID suffix gives each test instance its own registry branch, so a setting one test
    ''' saves, such as InsertCSComments = 0, cannot reach another test; Dispose deletes the whole
    ''' branch.
    ''' </summary>
    Private ReadOnly m_sAppName As String = "CodeSMART 10 Error Handling Tests " & Guid.NewGuid().ToString("N")
    ''' <summary>
    ''' The same settings object is passed for both settings arguments that ErrorHandling and
    ''' BulkProcessor take.
    ''' </summary>
    Private ReadOnly m_oHKCU As CAppSettings
    ''' <summary>
    ''' Holds the two DAO databases opened in the constructor. Tests edit the team database's
    ''' EHTemplates table directly, and the components see those edits through this shared object.
    ''' </summary>
    Private ReadOnly m_oDbServer As New SyvoRix.CodeSMART10.Globals.DbServer

    ''' <summary>
    ''' VB sample. Its third and fourth lines are the two statements in Run. The fourth line, "
    ''' x = x + 1", has 17 characters, so column 18 is just past its end.
    ''' </summary>
    Private Const S_VB As String = _
        "Module A" & vbCrLf & _
        "    Sub Run()" & vbCrLf & _
        "        Dim x As Integer = 1" & vbCrLf & _
        "        x = x + 1" & vbCrLf & _
        "    End Sub" & vbCrLf & _
        "End Module" & vbCrLf

    ''' <summary>
    ''' C# sample. Its fifth and sixth lines hold the statements. The sixth line, "        x++;",
    ''' has 12 characters, so column 13 is its end. Column 9 is the first character after the
    ''' 8-space indent.
    ''' </summary>
    Private Const S_CS As String = _
        "class A" & vbCrLf & _
        "{" & vbCrLf & _
        "    void Run()" & vbCrLf & _
        "    {" & vbCrLf & _
        "        int x = 1;" & vbCrLf & _
        "        x++;" & vbCrLf & _
        "    }" & vbCrLf & _
        "}" & vbCrLf

    ''' <summary>The settings and databases as the add-in makes them, from the templates pdat.dtd and tdat.dtd.</summary>
    Public Sub New()
        ' Registered before the first COM class, the settings object, is created below.
        ComStandIns.ComStandIns.Register()
        m_oHKCU = New CAppSettingsClass()
        ' Together with the next three assignments, this puts the settings under the current
        ' user's Software branch, at the same path that Dispose deletes.
        m_oHKCU.RootKey = ESettingsRoot.eSettingsRoot_HKeyCurrentUser
        m_oHKCU.MainBranch = "Software"
        m_oHKCU.CompanyName = "SyvoRix"
        m_oHKCU.AppName = m_sAppName
        ' The .dtd templates are read from the folder of the assembly that holds Utils, so they
        ' must be deployed beside it.
        Dim sTemplates As String = Path.GetDirectoryName(GetType(SyvoRix.CodeSMART10.Globals.Utils).Assembly.Location)
        ' A new temporary folder for each instance gives every test databases freshly made from
        ' the templates.
        Dim sDest As String = Path.Combine(Path.GetTempPath(), "cs10eh_" & Guid.NewGuid().ToString("N"))
        ' The two calls differ only in the flag. Between them they must leave Personal.mdb and
        ' Team.mdb in sDest, because both files are opened below.
        SyvoRix.CodeSMART10.Globals.Utils.CreateDatabaseFromDtd(False, sTemplates, sDest)
        SyvoRix.CodeSMART10.Globals.Utils.CreateDatabaseFromDtd(True, sTemplates, sDest)
        ' One DAO workspace opens both databases.
        Dim oWorkspace As DAO.Workspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        m_oDbServer.gDbCode = oWorkspace.OpenDatabase(Path.Combine(sDest, "Personal.mdb"))
        m_oDbServer.gDbTeam = oWorkspace.OpenDatabase(Path.Combine(sDest, "Team.mdb"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Passing False makes the call not throw when the key is missing, for example after a test
        ' that saved no setting.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\SyvoRix\" & m_sAppName, False)
    End Sub

    Private Shared Function OpenIde(ByVal sFile As String, ByVal sText As String) As StandInIde
        Dim sFolder As String = IdeFolder(sFile, sText)
        Dim oIde As StandInIde = StandInIde.Open(sFolder)
        oIde.OpenDocument(Path.Combine(sFolder, sFile))
        Return oIde
    End Function

    ''' <summary>
    ''' A new window handler is made and initialized with the same DTE before ErrorHandling receives
    ''' it.
    ''' </summary>
    Private Function NewErrorHandling(ByVal oIde As StandInIde) As ErrorHandling
        Dim oWindows As New SyvoRix.CodeSMART10.Utility.WindowHandler
        oWindows.Init(oIde.Dte)
        Return New ErrorHandling(oIde.Dte, Nothing, m_oHKCU, m_oHKCU, m_oDbServer, oWindows)
    End Function

    ''' <summary>
    ''' Takes the same arguments as ErrorHandling but no window handler.
    ''' </summary>
    Private Function NewBulkProcessor(ByVal oIde As StandInIde) As BulkProcessor
        Return New BulkProcessor(oIde.Dte, Nothing, m_oHKCU, m_oHKCU, m_oDbServer)
    End Function

    ''' <summary>The text's code lines without their indentation (the IDE reformats a member after an insertion).</summary>
    Private Shared Function CodeLines(ByVal sText As String) As String
        ' Splits on CRLF, trims every line, drops empty lines and joins the rest with "|". For
        ' example, "    {" & vbCrLf & "" becomes "{". Indentation and blank lines therefore do not
        ' affect the comparison.
        Return String.Join("|", sText.Split({vbCrLf}, StringSplitOptions.None).Select(Function(s) s.Trim()).Where(Function(s) s.Length > 0))
    End Function

    ''' <summary>The member at the caret with its marked block, as InsertTryCatchMemberBlocksCW leaves it.</summary>
    Private Function InsertAt(ByVal sFile As String, ByVal sText As String, ByVal iLine As Integer) As StandInIde
        Dim oIde As StandInIde = OpenIde(sFile, sText)
        ' Column 9 is the first character after the 8-space indent, so the caret sits on a
        ' statement inside the member.
        oIde.MoveTo(iLine, 9)
        NewBulkProcessor(oIde).InsertUnattended()
        Return oIde
    End Function

    <Fact>
    Public Sub EncloseSelectionWrapsTheSelectedLinesInTheDefaultTemplate()
        Dim oIde As StandInIde = OpenIde("A.vb", S_VB)
        ' The selection runs from the start of the third line to column 18 of the fourth, just
        ' past "x = x + 1", so it covers both whole statements.
        oIde.Select(3, 1, 4, 18)

        ' False uses the default template without a window. The test further down that passes True
        ' gets the template picker instead.
        NewErrorHandling(oIde).EncloseSelectionInTryCatch(False)

        ' The expected text is the sample with the two statements moved into Try...End Try and
        ' indented one more level. It is compared exactly, indentation included.
        Assert.Equal(S_VB.Replace( _
            "        Dim x As Integer = 1" & vbCrLf & "        x = x + 1" & vbCrLf, _
            "        Try" & vbCrLf & _
            "            Dim x As Integer = 1" & vbCrLf & _
            "            x = x + 1" & vbCrLf & _
            "        Catch ex As Exception" & vbCrLf & _
            "            MsgBox(ex.Message)" & vbCrLf & _
            "        End Try" & vbCrLf), oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub EncloseEachLineWrapsEverySelectedLineInItsOwnBlock()
        Dim oIde As StandInIde = OpenIde("A.cs", S_CS)
        ' Column 13 is the end of "        x++;", so both C# statements are selected.
        oIde.Select(5, 1, 6, 13)

        NewErrorHandling(oIde).EncloseEachLineInTryCatch(False)

        ' "{0}" is filled with String.Replace rather than String.Format, so the braces in the
        ' block need no escaping. Each selected statement gets its own block.
        Dim sBlock As String = "try|{|{0}|}|catch (Exception ex)|{|MessageBox.Show(ex.Message);|}"
        Assert.Equal("class A|{|void Run()|{|" & sBlock.Replace("{0}", "int x = 1;") & "|" & sBlock.Replace("{0}", "x++;") & "|}|}", CodeLines(oIde.ActiveText))
    End Sub

    ''' <summary>Runs the command; once its window shows, Act works on it (and leaves it with a button).</summary>
    Private Shared Sub WithWindow(ByVal sTitle As String, ByVal Act As Action(Of Form), ByVal Command As Action)
        ' A Windows Forms timer ticks on this thread's message loop. The modal window's own loop
        ' keeps it ticking while Command blocks.
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    Dim oForm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text = sTitle AndAlso f.Visible)
                                    ' Every 50 ms the tick looks for a visible form with exactly
                                    ' this title, and returns until one shows.
                                    If oForm Is Nothing Then Return
                                    ' The timer stops before Act runs, so no later tick acts on
                                    ' the window a second time.
                                    oTimer.Stop()
                                    Act(oForm)
                                End Sub
        oTimer.Start()
        ' Command returns only after Act's button has closed the window.
        Command()
        oTimer.Dispose()
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal oForm As Form, ByVal sName As String) As T
        ' Searches the child controls recursively and takes the first match. An absent name gives
        ' an empty array, and indexing it throws.
        Return CType(oForm.Controls.Find(sName, True)(0), T)
    End Function

    <Fact>
    Public Sub EncloseSelectionInSpecificUsesTheTemplateChosenInTheWindow()
        ' Adds a second, non-default template to the team database. The window's list then shows
        ' it second, where SelectedIndex = 1 picks it.
        Dim rsTemplates As DAO.Recordset = m_oDbServer.gDbTeam.OpenRecordset("EHTemplates", DAO.RecordsetTypeEnum.dbOpenTable)
        rsTemplates.AddNew()
        rsTemplates.Fields("CategID").Value = 2
        rsTemplates.Fields("Name").Value = "Logged"
        rsTemplates.Fields("Header").Value = "try" & vbCrLf & "{"
        rsTemplates.Fields("Footer").Value = "}" & vbCrLf & "catch (Exception ex)" & vbCrLf & "{" & vbCrLf & "    Log(ex);" & vbCrLf & "}"
        rsTemplates.Fields("Default").Value = False
        rsTemplates.Update()
        Dim oIde As StandInIde = OpenIde("A.cs", S_CS)
        ' Only the sixth line, "x++;", is selected, so only that statement is enclosed.
        oIde.Select(6, 1, 6, 13)

        WithWindow("Select a 'Try...Catch' Template", _
            Sub(oForm)
                Find(Of ListBox)(oForm, "lstTemplates").SelectedIndex = 1
                Find(Of Button)(oForm, "btnOK").PerformClick()
            End Sub, _
            Sub() NewErrorHandling(oIde).EncloseSelectionInTryCatch(True))

        ' The footer is the added template's, with Log(ex) in place of the default MessageBox
        ' call, and "int x = 1;" stays outside the block.
        Assert.Equal("class A|{|void Run()|{|int x = 1;|try|{|x++;|}|catch (Exception ex)|{|Log(ex);|}|}|}", CodeLines(oIde.ActiveText))
    End Sub

    <Fact>
    Public Sub TemplatesManagerSavesTheChangedTemplateOnOk()
        Dim oIde As StandInIde = OpenIde("A.cs", S_CS)

        WithWindow("'Try...Catch' Templates Manager", _
            Sub(oForm)
                Find(Of ListBox)(oForm, "lstTemplates").SelectedIndex = 1
                ' {MemberName} is a template parameter. Clicking OK must save the changed header
                ' to the database.
                Find(Of TextBox)(oForm, "txtHeader").Text = "try // {MemberName}" & vbCrLf & "{"
                Find(Of Button)(oForm, "btnOK").PerformClick()
            End Sub, _
            Sub() NewErrorHandling(oIde).OpenTryCatchTemplatesManager())
        oIde.Select(6, 1, 6, 13)
        ' A default-template enclose run afterwards shows the edit was saved, and that
        ' {MemberName} is filled with the enclosing member's name, Run.
        NewErrorHandling(oIde).EncloseSelectionInTryCatch(False)

        Assert.Contains("try // Run" & vbCrLf, oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub InsertAtTheCaretWrapsTheMemberBodyInAMarkedBlock()
        ' The caret goes on "int x = 1;", inside Run.
        Dim oIde As StandInIde = InsertAt("A.cs", S_CS, 5)

        ' The header and footer are each wrapped in marker comments, and the member's statements
        ' stay between them unchanged.
        Assert.Equal("class A|{|void Run()|{|//<EhHeader>|try|{|//</EhHeader>|int x = 1;|x++;|" & _
            "//<EhFooter>|}|catch (Exception ex)|{|MessageBox.Show(ex.Message);|}|//</EhFooter>|}|}", CodeLines(oIde.ActiveText))
    End Sub

    <Fact>
    Public Sub RemoveAtTheCaretTakesTheMarkedBlockOutAgain()
        Dim oIde As StandInIde = InsertAt("A.cs", S_CS, 5)
        ' Moves the caret to another place in the changed member before removing, so removal does
        ' not depend on the caret staying where the insertion was made.
        oIde.MoveTo(12, 9)

        NewBulkProcessor(oIde).RemoveUnattended()

        ' Compared with CodeLines because the IDE may re-indent. Matching the sample shows both
        ' markers and the template lines are gone.
        Assert.Equal(CodeLines(S_CS), CodeLines(oIde.ActiveText))
    End Sub

    <Fact>
    Public Sub RemoveAtTheScopeChosenInTheWindowTakesTheBlockOut()
        Dim oIde As StandInIde = InsertAt("A.cs", S_CS, 5)

        WithWindow("Remove 'Try...Catch' Member Block(s)", _
            Sub(oForm)
                ' Picks the list's third scope. The assertion below needs it to cover the member
                ' that holds the block.
                Find(Of ListBox)(oForm, "lstScopes").SelectedIndex = 2
                Find(Of Button)(oForm, "btnOK").PerformClick()
            End Sub, _
            Sub() NewBulkProcessor(oIde).Remove())

        Assert.Equal(CodeLines(S_CS), CodeLines(oIde.ActiveText))
    End Sub

    <Fact>
    Public Sub RemoveLeavesAMemberWithoutABlockAsItIs()
        Dim oIde As StandInIde = OpenIde("A.cs", S_CS)
        oIde.MoveTo(5, 9)

        NewBulkProcessor(oIde).RemoveUnattended()

        ' An exact comparison, so removal must leave a member without a block untouched,
        ' whitespace included.
        Assert.Equal(S_CS, oIde.ActiveText)
    End Sub

    ''' <summary>
    ''' The member-wide insertion follows the language (VB's markers and template), the settings (no markers
    ''' when InsertCSComments is off, no ordinary member when InsertInNonEntryPointRoutines is off), a member's
    ''' own "CSEH:" scheme line (Skip) and fills the template's parameters.
    ''' </summary>
    <Fact>
    Public Sub InsertFollowsTheLanguageTheSettingsTheMemberSchemeAndTheTemplateParameters()
        ' VB gets ' markers and the VB template: Try, Catch ex As Exception and MsgBox.
        Assert.Equal("Module A|Sub Run()|'<EhHeader>|Try|'</EhHeader>|Dim x As Integer = 1|x = x + 1|" & _
            "'<EhFooter>|Catch ex As Exception|MsgBox(ex.Message)|End Try|'</EhFooter>|End Sub|End Module", CodeLines(InsertAt("A.vb", S_VB, 3).ActiveText))

        Dim sSkip As String = S_CS.Replace("    void Run()", "    // CSEH: Skip" & vbCrLf & "    void Run()")
        ' Compared exactly: the Skip scheme line stops any insertion.
        Assert.Equal(sSkip, InsertAt("A.cs", sSkip, 6).ActiveText)

        Dim rsTemplates As DAO.Recordset = m_oDbServer.gDbTeam.OpenRecordset("EHTemplates", DAO.RecordsetTypeEnum.dbOpenTable)
        ' Moves from the first record to the second. The assertion below shows that record is the
        ' template the C# insertion uses.
        rsTemplates.MoveNext()
        rsTemplates.Edit()
        rsTemplates.Fields("Header").Value = "try // {ClassName}.{MemberName}" & vbCrLf & "{"
        rsTemplates.Update()
        ' Saved in this test's registry branch through the same settings object the processor
        ' reads.
        m_oHKCU.SaveSetting(TryCatchSettings.S_EH_REGKEY, "InsertCSComments", 0)
        ' {ClassName}.{MemberName} becomes "A.Run", and with InsertCSComments at 0 no marker
        ' comments appear.
        Assert.Equal("class A|{|void Run()|{|try // A.Run|{|int x = 1;|x++;|}|catch (Exception ex)|{|MessageBox.Show(ex.Message);|}|}|}", _
            CodeLines(InsertAt("A.cs", S_CS, 5).ActiveText))

        m_oHKCU.SaveSetting(TryCatchSettings.S_EH_REGKEY, "InsertInNonEntryPointRoutines", 0)
        ' With ordinary members excluded, Run gets nothing, so the text is unchanged.
        Assert.Equal(S_CS, InsertAt("A.cs", S_CS, 5).ActiveText)
    End Sub
End Class

''' <summary>
''' With parallelization disabled, xUnit runs this collection apart from every other collection, not
''' only one test at a time within it.
''' </summary>
<CollectionDefinition("SyvoRixCodeSMART10ErrorHandlingTests", DisableParallelization:=True)>
Public Class SyvoRixCodeSMART10ErrorHandlingCollection
End Class
