Imports System.IO
Imports SyvoRix.CodeSMART2008_2K5.Connector
Imports VisualStudioStandIn
Imports Xunit

''' <summary>
''' Part 022 (SyvoRix.CodeSMART2008_2K5.Connector), the VS 2005/2008 add-in, as Visual Studio runs it on the stand-in
''' IDE: OnConnection at startup and OnStartupComplete, commands through Exec, then OnBeginShutdown and OnDisconnection.
''' </summary>
Public Class SyvoRixCodeSMART20082K5ConnectorTests
    Implements IDisposable

    ''' <summary>
    ''' Drives the add-in's Connect object the way the host does, over one opened source file per
    ''' test. Start writes the registry values the add-in reads at startup, opens StandInIde, then
    ''' calls OnConnection and OnStartupComplete. Each test then runs commands through Exec, which
    ''' builds the full command name from S_PROGID and fails the test unless the add-in reports the
    ''' command handled. Shown polls on a timer for modal windows, records each one's title and
    ''' hands it to an answering callback, so dialogs never block a test. xUnit calls Dispose after
    ''' each test; it runs Shutdown inside Shown and disposes every form that was answered.
    ''' </summary>
    Private Const S_PROGID As String = "AxtCs2008_2K5.Connect."
    ''' <summary>
    ''' Public is included with NonPublic and Instance, so one lookup finds an instance member
    ''' whatever its access: the private marker field and the protected OnMouseUp and OnKeyDown
    ''' handlers invoked by reflection below all go through it.
    ''' </summary>
    Private Const F_PRIVATE As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    ''' <summary>
    ''' Set only by Start, so every test calls Start (or StartWith) before touching the IDE, the
    ''' document or the tool windows.
    ''' </summary>
    Private m_oIde As StandInIde
    ''' <summary>
    ''' Shutdown treats Nothing as already shut down or never started, so the Shutdown a test calls
    ''' itself and the one Dispose calls do not run the add-in's shutdown twice.
    ''' </summary>
    Private m_oConnect As Connect
    ''' <summary>
    ''' Shared because Shown is Shared. It gathers every form that Shown closed (closed, not
    ''' disposed) and is emptied in each Dispose, so it only holds the forms of the running test.
    ''' </summary>
    Private Shared ReadOnly s_aAnswered As New List(Of Form)

    ''' <summary>The add-in's globals (module GlobalTypes).</summary>
    Private Shared Function GlobalField(ByVal sName As String) As Reflection.FieldInfo
        ' Only the name is given, so only public fields are found; callers read them with
        ' GetValue(Nothing) because module fields are static. A name that does not exist gives
        ' Nothing and fails at the caller's GetValue.
        Return GetType(Connect).Assembly.GetType("SyvoRix.CodeSMART2008_2K5.Connector.GlobalTypes").GetField(sName)
    End Function

    ''' <summary>
    ''' Visual Studio starting with the add-in over a file of the given text. Mono can't convert a picture for COM
    ''' (AxHost.GetIPictureDispFromPicture), so each command bar button with an image reports it in a box: those are
    ''' left out of what the start shows.
    ''' </summary>
    Private Function Start(ByVal sFileName As String, ByVal sText As String) As List(Of String)
        ' Run on every Start, before the IDE is opened and before the add-in connects.
        ComStandIns.ComStandIns.Register()
        ' The installer's AppPath: the add-in's folder.
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\Settings")
            ' Points the add-in at the folder of the assembly that holds Connect, so it finds the
            ' files it expects beside itself.
            oKey.SetValue("AppPath", Path.GetDirectoryName(GetType(Connect).Assembly.Location))
        End Using
        ' The automatic update check is off (the Web Update pane's setting): the start asks no server.
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\WebUpdate")
            ' Must be written before OnConnection, because the add-in reads it during startup.
            oKey.SetValue("Enable", 0)
        End Using
        ' The document's path is the file name inside the folder that IdeFolder returns for that
        ' name and text.
        m_oIde = StandInIde.Open(Path.Combine(IdeFolder(sFileName, sText), sFileName))
        m_oConnect = New Connect()
        ' Registered without the trailing dot; S_PROGID carries the dot that separates the
        ' add-in's name from a command name in Exec.
        Dim oAddIn As EnvDTE.AddIn = m_oIde.AddAddIn("AxtCs2008_2K5.Connect", m_oConnect)
        ' The same empty custom array is passed to all four lifecycle calls: here and in Shutdown.
        Dim aCustom As Array = New Object() {}
        ' Startup runs inside Shown, so a box shown while connecting is recorded and closed
        ' instead of blocking. Only messages that contain "commandbar image." are dropped; every
        ' other window still shows up in the result the tests check.
        Return Shown(Sub()
                         m_oConnect.OnConnection(m_oIde.Dte, Extensibility.ext_ConnectMode.ext_cm_Startup, oAddIn, aCustom)
                         m_oConnect.OnStartupComplete(aCustom)
                     End Sub).FindAll(Function(s) Not s.Contains("commandbar image."))
    End Function

    ''' <summary>
    ''' Runs the action; each modal window that it shows is handed to Answer (if given) and closed. Gives the windows'
    ''' titles and, for a message box, its text.
    ''' </summary>
    Private Shared Function Shown(ByVal Action As Action, Optional ByVal Answer As Action(Of Form) = Nothing) As List(Of String)
        ' Filled from the timer's Tick handler, which runs on the same thread as Action, so no
        ' locking is needed.
        Dim aShown As New List(Of String)
        ' A Windows Forms timer ticks only while this thread pumps messages, which it does inside
        ' a modal window's loop. A dialog opened by Action is therefore handled while Action is
        ' blocked on it; ticks come about every 10 ms.
        Dim oTimer As New Timer With {.Interval = 10}
        AddHandler oTimer.Tick, Sub()
                                    ' Only a form that is both modal and visible counts; a
                                    ' modeless tool window or a form already closing is skipped,
                                    ' and a tick that finds none does nothing.
                                    Dim oForm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                    If oForm Is Nothing Then Return
                                    ' Where the form's type has a non-public instance field
                                    ' msgbox_text, its value is added after the title: a box
                                    ' titled "T" with text "X" gives "T: X", and any other form
                                    ' gives just "T".
                                    Dim oText = oForm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                    aShown.Add(oForm.Text & If(oText Is Nothing, "", ": " & CStr(oText.GetValue(oForm))))
                                    ' Recorded before Answer runs, so the form is disposed in
                                    ' Dispose even if Answer throws.
                                    s_aAnswered.Add(oForm)
                                    ' Answer may close the form itself, for example by clicking OK
                                    ' or setting DialogResult; Close runs only when the form is
                                    ' still visible, which ends the modal loop so Action can go
                                    ' on.
                                    If Answer IsNot Nothing Then Answer(oForm)
                                    If oForm.Visible Then oForm.Close()
                                End Sub
        ' Started just before Action, so windows opened before this call are not answered.
        oTimer.Start()
        Try
            Action()
        Finally
            ' Disposed in Finally, so a throwing Action leaves no timer ticking into later tests;
            ' the exception still reaches the caller and aShown is then not returned.
            oTimer.Dispose()
        End Try
        Return aShown
    End Function

    ''' <summary>Runs the command as the IDE does; gives the modal windows that it shows (see Shown).</summary>
    Private Function Exec(ByVal sCommand As String, Optional ByVal Answer As Action(Of Form) = Nothing) As List(Of String)
        ' Receives the add-in's answer through the ByRef argument of Exec; it stays False if Exec
        ' never sets it.
        Dim bHandled As Boolean
        Dim aShown = Shown(Sub()
                               Dim oIn As Object = Nothing, oOut As Object = Nothing
                               ' The full name is S_PROGID plus the command, e.g. "CodeExplorer"
                               ' becomes "AxtCs2008_2K5.Connect.CodeExplorer", the form in which
                               ' the add-in registers its commands.
                               m_oConnect.Exec(S_PROGID & sCommand, EnvDTE.vsCommandExecOption.vsCommandExecOptionDoDefault, oIn, oOut, bHandled)
                           End Sub, Answer)
        ' Checked after the windows were answered and closed, so an unhandled command fails the
        ' test even when it showed something.
        Assert.True(bHandled)
        Return aShown
    End Function

    Private Sub Shutdown()
        ' Dispose calls this again after tests that shut down themselves; the Nothing check makes
        ' the second call do nothing.
        If m_oConnect Is Nothing Then Return
        Dim aCustom As Array = New Object() {}
        ' OnBeginShutdown comes before OnDisconnection, in the order the host uses when it closes.
        m_oConnect.OnBeginShutdown(aCustom)
        m_oConnect.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, aCustom)
        ' Cleared last, so a failure in either call leaves m_oConnect set and Dispose's later call
        ' tries again.
        m_oConnect = Nothing
    End Sub

    ''' <summary>Shuts the add-in down, and disposes the windows answered (closed, not disposed): a finalizer of one that
    ''' owns a message box would lay it out at exit, after Mono's graphics library is gone.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Shutdown runs inside Shown, so a box shown while unloading is closed rather than
        ' blocking the test run.
        Shown(AddressOf Shutdown)
        ' Only forms are disposed here; the add-in itself was already unloaded by Shutdown.
        s_aAnswered.ForEach(Sub(o) o.Dispose())
        s_aAnswered.Clear()
    End Sub

    Private Const S_VB As String = "Public Class Sample" & vbCrLf & _
        "    Public Sub Run()" & vbCrLf & _
        "        Dim a As Integer = 1" & vbCrLf & _
        "    End Sub" & vbCrLf & _
        "End Class" & vbCrLf

    <Fact>
    Public Sub StartupMakesTheSettingsDatabasesAndCommandsAndShutdownUnloads()
        ' A clean start shows no window at all, apart from the command bar image reports that
        ' Start leaves out.
        Dim aShown = Start("Sample.vb", S_VB)
        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))

        Dim oHKCU = CType(GlobalField("g_oAppSettings_HKCU").GetValue(Nothing), CyvaTor.CAppSettings)
        Assert.Equal("CodeSMART 2009 for VS.NET", oHKCU.AppName)
        Dim oDbServer = CType(GlobalField("g_oDbServer").GetValue(Nothing), SyvoRix.CodeSMART2008_2K5.Globals.DbServer)
        ' Passing False asks that the databases be open without forcing a reopen; True means
        ' startup already opened them.
        Assert.True(oDbServer.InsureDbOpened(False))
        Assert.Contains(S_PROGID & "CodeExplorer", m_oIde.CommandNames)
        Assert.Contains("&CodeSMART", m_oIde.CommandBarNames)
        Assert.Equal("SyvoRix CodeSMART 2009 for VS.NET was successfully loaded.", m_oIde.Dte.StatusBar.Text)

        ' Called directly so the status bar text and the globals can be read after unloading;
        ' Dispose's call then does nothing.
        Shutdown()

        Assert.Equal("SyvoRix CodeSMART 2009 for VS.NET was successfully unloaded.", m_oIde.Dte.StatusBar.Text)
        ' Unloading releases the tool windows global, so a second start would build them anew.
        Assert.Null(GlobalField("g_oToolWindows").GetValue(Nothing))
    End Sub

    <Fact>
    Public Sub StartupKeepsATeamDatabaseFolderOnANetworkShare()
        Const S_KEY As String = "HKEY_CURRENT_USER\Software\SyvoRix\CodeSMART 2009 for VS.NET\Databases"
        ' An empty TeamDbPathAlreadyVerified makes startup check the team folder; the test expects
        ' startup to keep the path unchanged and mark it verified as "Done".
        Microsoft.Win32.Registry.SetValue(S_KEY, "TeamDbPath", "\\server\share\")
        Microsoft.Win32.Registry.SetValue(S_KEY, "TeamDbPathAlreadyVerified", "")
        Try
            Start("Sample.vb", S_VB)

            Assert.Equal("\\server\share\", Microsoft.Win32.Registry.GetValue(S_KEY, "TeamDbPath", ""))
            Assert.Equal("Done", Microsoft.Win32.Registry.GetValue(S_KEY, "TeamDbPathAlreadyVerified", ""))
        Finally
            ' The path is emptied in Finally, so a failure does not leave the team folder for
            ' later tests; the verified flag stays "Done".
            Microsoft.Win32.Registry.SetValue(S_KEY, "TeamDbPath", "")
        End Try
    End Sub

    <Fact>
    Public Sub AGatedCommandThroughExecShowsTheEvaluationWarningAndLeavesTheDocument()
        Start("Sample.vb", S_VB)

        ' Exactly one box is expected, whose text contains "unregistered version", and the
        ' document must not change.
        Dim aShown = Exec("ImplementInterface")

        Assert.True(aShown.Count = 1 AndAlso aShown(0).Contains("unregistered version"), String.Join(vbLf, aShown))
        Assert.Equal(S_VB, m_oIde.ActiveText)
    End Sub

    ' CbrManagers
    <Fact>
    Public Sub ManagersShowTheCodeLibraryExplorer()
        Start("Sample.vb", S_VB)

        Dim aShown = Exec("CodeLibraryManager")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        ' Single fails if no Code Library Explorer window, or more than one, was made.
        Assert.True(m_oIde.ToolWindowsMade.Single(Function(w) w.Caption.StartsWith("Code Library Explorer")).Visible)
    End Sub

    ' CbrDesignerTools
    <Fact>
    Public Sub DesignerToolsSetTheTabOrderChosenInTheTabOrderDesigner()
        Start("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        ' The designer view of the document's project item gives the designer host in which the
        ' test builds the form.
        Dim oHost = CType(m_oIde.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object, ComponentModel.Design.IDesignerHost)
        ' The root's site name is set to the class name, so the designer's form is named like the
        ' class in the document.
        oHost.RootComponent.Site.Name = "Form1"
        Dim txtX = CType(oHost.CreateComponent(GetType(TextBox), "txtName"), TextBox)
        Dim btnX = CType(oHost.CreateComponent(GetType(Button), "btnOK"), Button)
        ' Added in this order, so txtName gets tab index 0 and btnOK tab index 1 before the
        ' command runs.
        CType(oHost.RootComponent, Form).Controls.AddRange({txtX, btnX})

        Exec("TabOrderDesigner",
            Sub(f)
                ' The second entry of the list is btnOK; moving it up and applying swaps the two,
                ' which the assert below sees as txtName 1 and btnOK 0.
                CType(f.Controls.Find("lstOrder", True)(0), ListBox).SelectedIndex = 1
                CType(f.Controls.Find("btnUp", True)(0), Button).PerformClick()
                CType(f.Controls.Find("btnApply", True)(0), Button).PerformClick()
            End Sub)

        Assert.Equal({1, 0}, {txtX.TabIndex, btnX.TabIndex})
        ' The design surface goes now: its finalizer fails under Mono.
        CType(oHost.GetService(GetType(ComponentModel.Design.DesignSurface)), ComponentModel.Design.DesignSurface).Dispose()
    End Sub

    ' CbrWindowLayouts
    <Fact>
    Public Sub WindowLayoutsKeepTheLayoutSavedInTheManager()
        Start("Sample.vb", S_VB)
        ' Read inside the callback, because the form is closed as soon as Answer returns.
        Dim asListed() As String = Nothing

        Dim aShown = Exec("WindowLayoutsManager",
            Sub(f)
                CType(f.Controls.Find("txtName", True)(0), TextBox).Text = "Coding"
                CType(f.Controls.Find("btnSave", True)(0), Button).PerformClick()
                asListed = CType(f.Controls.Find("lstLayouts", True)(0), ListBox).Items.Cast(Of String)().ToArray()
            End Sub)

        Assert.Equal({"Window Layouts Manager"}, aShown)
        Assert.Contains("Coding", asListed)
        Dim oHKCU = CType(GlobalField("g_oAppSettings_HKCU").GetValue(Nothing), CyvaTor.CAppSettings)
        ' The layout names are kept as one setting separated by "|", so "Coding" must be one of
        ' its parts.
        Assert.Contains("Coding", CStr(oHKCU.GetSetting("WindowLayouts", "Names", "")).Split("|"c))
    End Sub

    ' The review bars' Spelling Checker (MainCommandbar)
    <Fact>
    Public Sub SpellingCheckerListsTheMisspeltWordInItsResultsWindow()
        Start("Sample.vb", S_VB.Replace("        Dim a", "        ' Sets the frist value" & vbCrLf & "        Dim a"))

        Dim aShown = Exec("SpellingChecker")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Dim oWindow = m_oIde.ToolWindowsMade.Single(Function(w) w.Caption = "Spelling Checker Results")
        Dim oList = CType(CType(oWindow.Object, Control).Controls.Find("lvwResults", True).Single(), ListView)
        Assert.True(oWindow.Visible)
        Assert.Equal({"frist:3"}, oList.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & ":" & i.SubItems(1).Text).ToArray())
    End Sub

    ''' <summary>
    ''' A right click on the spelling pane asks for this edition's result pane menu, whose commands then reach that pane:
    ''' Group By This Field groups its rows by the column clicked, Clear Results empties them and not the rows of the pane
    ''' right-clicked before (the Code Commenting Analyzer's).
    ''' </summary>
    <Fact>
    Public Sub SpellingPaneMenuCommandsReachItsRowsNotThePaneClickedBefore()
        Start("Order.cs", "namespace Shop" & vbCrLf &
                          "{" & vbCrLf &
                          "    /// <summary>Ships <b>it</summary>" & vbCrLf &
                          "    public class Order" & vbCrLf &
                          "    {" & vbCrLf &
                          "        // Sets the frist value" & vbCrLf &
                          "        public void Ship() { }" & vbCrLf &
                          "    }" & vbCrLf &
                          "}" & vbCrLf)
        ' Finds a pane by the start of its caption and returns its results list; Last picks the
        ' most recent window of that caption.
        Dim Rows = Function(sCaption As String) CType(CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith(sCaption)).Object, Control).Controls.Find("lvwResults", True).Single(), ListView)
        ' Calls the list's protected OnMouseUp with a right button two pixels inside the cell, as
        ' a real click on that cell would.
        Dim RightClick = Sub(oList As ListView, oCell As Drawing.Rectangle) oList.GetType().GetMethod("OnMouseUp", F_PRIVATE).Invoke(oList, {New MouseEventArgs(MouseButtons.Right, 1, oCell.X + 2, oCell.Y + 2, 0)})
        Exec("CodeCommentingAnalyzer")
        Dim oComments = Rows("Code Commenting Analyzer")
        ' The comments pane is right-clicked first, so the menu commands run later must go to the
        ' spelling pane clicked after it and not to this one.
        RightClick(oComments, oComments.Items(0).Bounds)
        Exec("SpellingChecker")
        Dim oSpelling = Rows("Spelling Checker Results")
        Assert.Equal({"summary:3", "Ships:3", "b:3", "summary:3", "frist:6"}, oSpelling.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & ":" & i.SubItems(1).Text).ToArray())
        ' The cell clicked is in column 1, the line column, so grouping by this field gives one
        ' group per line.
        RightClick(oSpelling, oSpelling.Items(0).SubItems(1).Bounds)

        Exec("ResultPane_GroupByField")
        Assert.Equal({"3", "6"}, oSpelling.Groups.Cast(Of ListViewGroup)().Select(Function(g) g.Header).ToArray())
        Exec("ResultPane_Clear")

        Assert.Equal(0, oSpelling.Items.Count)
        Assert.Equal(3, oComments.Items.Count)
    End Sub

    ' CbrCommentingTools
    <Fact>
    Public Sub CommentBlockCommentsTheSelectionThroughTheEditor()
        Start("Sample.vb", S_VB)
        m_oIde.MoveTo(3, 1)

        Dim aShown = Exec("CommentBlock")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal(S_VB.Replace("        Dim a", "        'Dim a"), m_oIde.ActiveText)
    End Sub

    ' CbrXMLComments
    <Fact>
    Public Sub InsertXmlCommentWritesTheTemplateAboveTheMethodAtTheCaret()
        Start("Order.vb", "Public Class Order" & vbCrLf &
                          "    Public Function Total(ByVal count As Integer) As Decimal" & vbCrLf &
                          "    End Function" & vbCrLf &
                          "End Class" & vbCrLf)
        m_oIde.MoveTo(2, 5)

        Dim aShown = Exec("InsertXMLComment")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        ' The Function with one parameter gets a param tag named after it and a returns tag, both
        ' left empty, after the summary block.
        Assert.Equal("Public Class Order" & vbCrLf &
                     "    ''' <summary>" & vbCrLf &
                     "    '''     " & vbCrLf &
                     "    ''' </summary>" & vbCrLf &
                     "    ''' <param name=""count""></param>" & vbCrLf &
                     "    ''' <returns></returns>" & vbCrLf &
                     "    Public Function Total(ByVal count As Integer) As Decimal" & vbCrLf &
                     "    End Function" & vbCrLf &
                     "End Class" & vbCrLf, m_oIde.ActiveText)
    End Sub

    ' CbrStandardNames
    <Fact>
    Public Sub NamingStandardsManagerOpensItsWindow()
        Start("Sample.vb", S_VB)

        Assert.Equal({"Naming Standards Manager"}, Exec("NamingStandardsManager"))
    End Sub

    ' CbrExtendedFind
    <Fact>
    Public Sub FindLocallyListsTheWordAtTheCaretInThePane()
        ' The results go to the pane activated last (the "P2" setting): a fresh install's, the first.
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\ExtendedFindReplace")
            ' With no P2 value, the results go to the first Find & Replace pane, which the assert
            ' below reads.
            oKey.DeleteValue("P2", False)
        End Using
        Start("Sample.vb", S_VB.Replace("    End Sub", "        a = 2" & vbCrLf & "    End Sub"))
        m_oIde.MoveTo(4, 9)

        Dim aShown = Exec("FindLocally")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Dim oPane = CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith("Find & Replace 1")).Object, Control)
        Dim aRows = CType(oPane.Controls.Find("lvwResults", True).Single(), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToArray()
        ' Only the line column of each row is checked, in the order the pane lists them.
        Assert.Equal({"3", "4"}, aRows)
    End Sub

    ' CbrMcpBuffers
    <Fact>
    Public Sub McpBuffersPasteTheTextCopiedIntoABuffer()
        Start("Sample.vb", S_VB)
        m_oIde.Select(3, 13, 3, 29)

        Exec("CopyBuffer3")
        m_oIde.MoveTo(2, 1)
        Dim aShown = Exec("PasteBuffer3")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal(S_VB.Replace("    Public Sub", "a As Integer = 1    Public Sub"), m_oIde.ActiveText)
    End Sub

    ' CbrCodeFlow
    <Fact>
    Public Sub CodeFlowShowsTheFlowOfTheMethodAtTheCaret()
        Start("Flow.vb", "Public Class Flow" & vbCrLf & "    Public Sub Run(ByVal n As Integer)" & vbCrLf & "        If n > 0 Then" & vbCrLf &
              "            Return" & vbCrLf & "        End If" & vbCrLf & "    End Sub" & vbCrLf & "End Class" & vbCrLf)
        ' The caret is on the If line; the tree is rooted at the method Run and nests each
        ' statement under the block it is in, each shown with its line number.
        m_oIde.MoveTo(3, 9)

        Dim aShown = Exec("ParseMethodInCodeFlowExplorer")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Dim oPane = CType(m_oIde.ToolWindowsMade.Single(Function(w) w.Caption = "Code Flow").Object, Control)
        Dim oRoot = CType(oPane.Controls.Find("tvwFlow", True).Single(), TreeView).Nodes.Cast(Of TreeNode)().Single()
        Assert.Equal({"Run", "3: If n > 0 Then", "4: Return"}, {oRoot.Text, oRoot.Nodes(0).Text, oRoot.Nodes(0).Nodes(0).Text})
    End Sub

    ' CbrBookmarks
    <Fact>
    Public Sub InsertBookmarkPutsABookmarkCommentAboveTheCaretsLine()
        Start("Sample.vb", S_VB)
        m_oIde.MoveTo(3, 13)

        Dim aShown = Exec("InsertBookmark")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal(S_VB.Replace("        Dim a", "        ' BOOKMARK" & vbCrLf & "        Dim a"), m_oIde.ActiveText)
    End Sub

    ' CbrOutlining
    <Fact>
    Public Sub CreateRegionPutsTheSelectedLinesInARegionNamedInItsWindow()
        Start("Sample.vb", S_VB)
        m_oIde.Select(3, 1, 3, 29)

        Dim aShown = Exec("CreateRegionFromSelection",
            Sub(f)
                CType(f.Controls.Find("txtName", True)(0), TextBox).Text = "Locals"
                CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
            End Sub)

        Assert.Equal({"Create Region From Selection"}, aShown)
        Assert.Equal(S_VB.Replace("        Dim a", "        #Region ""Locals""" & vbCrLf & "        Dim a").Replace("= 1" & vbCrLf, "= 1" & vbCrLf & "        #End Region" & vbCrLf), m_oIde.ActiveText)
    End Sub

    ' CbrCustomCode
    <Fact>
    Public Sub CustomCodeInsertsTheLibraryItemInTheMemberAtTheCaret()
        Start("Sample.vb", S_VB)
        ' An item of the code library, in the personal database's table where the Code Library Explorer keeps it.
        Dim oDb = CType(GlobalField("g_oDbServer").GetValue(Nothing), SyvoRix.CodeSMART2008_2K5.Globals.DbServer).gDbCode
        ' The table is made only where it is missing, with ItemID and ParentID as Long and Name
        ' and Code as Memo.
        If Not oDb.TableDefs.Cast(Of DAO.TableDef)().Any(Function(t) t.Name = "CodeLibrary") Then
            Dim oTable = oDb.CreateTableDef("CodeLibrary")
            For Each sField In {"ItemID", "ParentID", "Name", "Code"}
                oTable.Fields.Append(oTable.CreateField(sField, If(sField.EndsWith("ID"), DAO.DataTypeEnum.dbLong, DAO.DataTypeEnum.dbMemo)))
            Next
            oDb.TableDefs.Append(oTable)
        End If
        Dim rs = oDb.OpenRecordset("CodeLibrary", DAO.RecordsetTypeEnum.dbOpenTable)
        ' A top-level item, ParentID 0, whose placeholders {ClassName} and {MemberName} are filled
        ' in on insertion: in Run of Sample they give "Sample.Run".
        rs.AddNew() : rs.Fields("ItemID").Value = 1022 : rs.Fields("ParentID").Value = 0 : rs.Fields("Name").Value = "Trace entry" : rs.Fields("Code").Value = "Trace.WriteLine(""{ClassName}.{MemberName}"")" : rs.Update() : rs.Close()
        m_oIde.MoveTo(3, 9)

        Dim aShown = Exec("InsertIterativeCode",
            Sub(f)
                ' These controls are looked up among the form's direct children, not searched for
                ' recursively.
                CType(f.Controls("cboScope"), ComboBox).SelectedItem = "Current member"
                CType(f.Controls("lstSchemes"), ListBox).SelectedItem = "Trace entry"
                CType(f.Controls("cmdOK"), Button).PerformClick()
            End Sub)

        Assert.Equal({"Insert Iterative Code"}, aShown)
        ' With Current member as the scope, the line goes only into Run, as the first line of its
        ' body.
        Assert.Equal(S_VB.Replace("Sub Run()" & vbCrLf, "Sub Run()" & vbCrLf & "        Trace.WriteLine(""Sample.Run"")" & vbCrLf), m_oIde.ActiveText)
    End Sub

    ' The Code Library Explorer's Insert Iterative Code
    <Fact>
    Public Sub CodeLibraryInsertsTheSelectedItemAsIterativeCode()
        Start("Sample.vb", S_VB)
        Exec("CodeLibraryManager")
        ' The Code Library Explorer is opened first, so the recordset is read from a database it
        ' has already set up.
        Dim rs = CType(GlobalField("g_oDbServer").GetValue(Nothing), SyvoRix.CodeSMART2008_2K5.Globals.DbServer).gDbCode.OpenRecordset("CodeLibrary", DAO.RecordsetTypeEnum.dbOpenTable)
        ' A new item: the library keeps those of earlier runs.
        Dim iKey As Integer = 1
        ' The new item's key is one more than the highest ItemID in the table, at least 1: IDs 5
        ' and 1022 give 1023, an empty table gives 1.
        While Not rs.EOF
            iKey = Math.Max(iKey, CInt(rs.Fields("ItemID").Value) + 1)
            rs.MoveNext()
        End While
        ' The item is written straight into the database, so the explorer shows it only after its
        ' Refresh below.
        rs.AddNew() : rs.Fields("ItemID").Value = iKey : rs.Fields("ParentID").Value = 0 : rs.Fields("Name").Value = "Halt" : rs.Fields("Code").Value = "Stop" : rs.Update() : rs.Close()
        Exec("CodeLibrary_Refresh")
        Dim tvwLibrary = CType(m_oIde.ToolWindowsMade.Last().Form.Controls.Find("tvwLibrary", True)(0), TreeView)
        ' Tree nodes are keyed by the item's ID as text, so Nodes.Find with that key finds the new
        ' item in any folder.
        tvwLibrary.SelectedNode = tvwLibrary.Nodes.Find(CStr(iKey), True)(0)
        Dim sChosen As String = Nothing

        Dim aShown = Exec("CodeLibrary_InsertIterativeCode",
            Sub(f)
                ' Read before anything is changed, to check that the item selected in the tree is
                ' the one preselected in the dialog.
                sChosen = CStr(CType(f.Controls("lstSchemes"), ListBox).SelectedItem)
                CType(f.Controls("cboScope"), ComboBox).SelectedItem = "Current document"
                CType(f.Controls("cmdOK"), Button).PerformClick()
            End Sub)

        Assert.Equal({"Insert Iterative Code"}, aShown)
        Assert.Equal("Halt", sChosen)
        ' With the whole document as scope, Stop goes into Run, the only method of the sample.
        Assert.Equal(S_VB.Replace("Sub Run()" & vbCrLf, "Sub Run()" & vbCrLf & "        Stop" & vbCrLf), m_oIde.ActiveText)
    End Sub

    ' CbrCloseWindows
    <Fact>
    Public Sub CloseAllCodeWindowsClosesTheCodeDocuments()
        Start("Sample.vb", S_VB)
        ' The document's window must be visible before the command, so the assert after it shows a
        ' change.
        Assert.Contains(m_oIde.Dte.Windows.Cast(Of EnvDTE.Window)(), Function(w) w.Visible AndAlso w.Caption = "Sample.vb")

        Dim aShown = Exec("CloseAllCodeWindows")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.DoesNotContain(m_oIde.Dte.Windows.Cast(Of EnvDTE.Window)(), Function(w) w.Visible AndAlso w.Caption = "Sample.vb")
    End Sub

    ' CbrErrorHandling
    <Fact>
    Public Sub InsertLineNumbersNumbersTheMethodsLines()
        Start("Sample.vb", S_VB)
        m_oIde.MoveTo(3, 1)

        Dim aShown = Exec("InsertLineNumbers")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        ' The line of the method body gets a number in front of it; the sample's Dim line is
        ' expected with 10.
        Assert.Contains("10:        Dim a As Integer = 1", m_oIde.ActiveText)
    End Sub

    ' CbrCodeBuilders
    <Fact>
    Public Sub SwitchAssignmentValuesSwapsTheSelectedAssignment()
        Start("Sample.vb", S_VB.Replace("        Dim a As Integer = 1", "        Dim a, b As Integer" & vbCrLf & "        a = b"))
        m_oIde.Select(4, 1, 4, 14)

        Dim aShown = Exec("SwitchAssignmentValues")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Contains("        b = a" & vbCrLf, m_oIde.ActiveText)
    End Sub

    ' Typing jobs, run from the keyboard hook (KeyboardHook.oKeyboardEvents_KeyDownEx/KeyUpEx): the keys reach it through
    ' the hook's stand-in, the editor taking each character between its key's down and up.
    Private Function TypeAt(ByVal iLine As Integer, ByVal iColumn As Integer, ByVal sKeys As String) As List(Of String)
        ' The hook follows the code window activated, as a click into it activates it.
        m_oIde.Dte.MainWindow.Activate()
        ' The main window is activated first, then the document, as a click into the code window
        ' would do, so the keyboard hook follows this document.
        m_oIde.Dte.ActiveDocument.Activate()
        ' The caret is moved after activation, so keys typed later go at this position.
        m_oIde.MoveTo(iLine, iColumn)
        Return TypeKeys(sKeys)
    End Function

    Private Function TypeKeys(ByVal sKeys As String) As List(Of String)
        ' Each character goes through the keyboard events, with m_oIde.Type as the editor's own
        ' typing. Running inside Shown catches any box that a typed key shows.
        Return Shown(Sub() DraraRenStandIn.CKeyboardEvents.Type(sKeys, AddressOf m_oIde.Type))
    End Function

    ''' <summary>Start, with the add-in's settings of the section set to the names and values given (name, value, ...),
    ''' which it reads at its start; they go again after it.</summary>
    Private Sub StartWith(ByVal sFileName As String, ByVal sText As String, ByVal sSection As String, ByVal ParamArray aNamesAndValues() As Object)
        ' The names and values come in pairs, name at an even index and its value after it:
        ' ("EnableRound", 1) writes one value.
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\" & sSection)
            For i As Integer = 0 To aNamesAndValues.Length - 1 Step 2
                oKey.SetValue(CStr(aNamesAndValues(i)), aNamesAndValues(i + 1))
            Next
            ' Start runs while the values are in the registry, because the add-in reads them at
            ' startup.
            Try
                Start(sFileName, sText)
            Finally
                ' The values are deleted even when Start fails; a missing value is ignored because
                ' the second argument is False.
                For i As Integer = 0 To aNamesAndValues.Length - 1 Step 2
                    oKey.DeleteValue(CStr(aNamesAndValues(i)), False)
                Next
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TypingAnOpeningBracketAddsTheClosingOne()
        ' Automatic brackets are turned on, and so are round brackets in particular.
        StartWith("Sample.vb", S_VB, "AutoBrackets", "EnableAutoBrackets", 1, "EnableRound", 1)

        Dim aShown = TypeAt(3, 29, " + Math.Abs(")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.Equal(S_VB.Replace("= 1", "= 1 + Math.Abs()"), m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub TypingAnAutoTextAliasAndTwoDotsInsertsItsText()
        ' Without Shift+Tab as the key that expands, a dot typed after "alias." does.
        StartWith("Sample.vb", S_VB, "AutoText", "UseShiftTab", 0)

        ' The tip window that the alias's last key shows needs the code window's handle from the text document
        ' assistant, which Mono can't make (it needs WPF): that key reports the failure in a box.
        TypeAt(4, 1, "        msg..")

        ' The alias "msg" expands to MsgBox(""), which takes the place of the typed text in front
        ' of "    End Sub", with no line break typed.
        Assert.Equal(S_VB.Replace("    End Sub", "        MsgBox("""")    End Sub"), m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub TypingTheStartOfAStatementListsItAndTabPutsItInTheWordsPlace()
        Start("Sample.vb", S_VB)

        TypeAt(4, 1, "        sel")

        ' Single finds exactly one visible SmartComplete form, and only its list box is read.
        Dim oList = CType(Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Name = "SmartComplete" AndAlso f.Visible).Controls("lstSmartComplete"), ListBox)
        Assert.Equal({"Select Case"}, oList.Items.Cast(Of String)())

        ' Tab is kept from the editor while the list shows, and the hook sends Enter to the list instead (SendKeys, to the
        ' active window: Xvfb, without a window manager, activates none, so the Enter is given to the list here).
        TypeKeys(vbTab)
        ' The Tab has not reached the document: "sel" is still the word in front of "    End Sub".
        Assert.Equal(S_VB.Replace("    End Sub", "        sel    End Sub"), m_oIde.ActiveText)
        ' Enter is given to the list through its protected OnKeyDown, which picks the entry shown.
        oList.GetType().GetMethod("OnKeyDown", F_PRIVATE).Invoke(oList, {New KeyEventArgs(Keys.Enter)})

        Assert.False(oList.Visible)
        ' The list closes and "Select Case" takes the place of "sel".
        Assert.Equal(S_VB.Replace("    End Sub", "        Select Case    End Sub"), m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub SelectingAControlOnADesignerShowsItsPropertyTips()
        ' The tips show after 10 ms, and list Type, Name and Text in that order, the names
        ' separated by ";".
        StartWith("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf, "PropertyTips", "Delay", 10, "Properties", "(Type);Name;Text")
        Dim oHost = CType(m_oIde.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object, ComponentModel.Design.IDesignerHost)
        Dim btnOK = CType(oHost.CreateComponent(GetType(Button), "btnOK"), Button)
        btnOK.Text = "OK"
        CType(oHost.RootComponent, Form).Controls.Add(btnOK)

        ' Selecting the button in the designer is what makes the add-in show the tips.
        CType(btnOK.Site.GetService(GetType(ComponentModel.Design.ISelectionService)), ComponentModel.Design.ISelectionService).SetSelectedComponents({btnOK})

        ' The tips show once the delay is over.
        Dim aTips As String() = Nothing
        ' Wait at most 3 seconds; DoEvents lets the add-in's delay timer run while the loop checks
        ' for the tips form.
        Dim dtEnd As Date = Date.Now.AddSeconds(3)
        Do While aTips Is Nothing AndAlso Date.Now < dtEnd
            Application.DoEvents()
            Dim frmTips = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = "PropertyTips" AndAlso f.Visible)
            If frmTips IsNot Nothing Then aTips = CType(frmTips.Controls("lstProperties"), ListBox).Items.Cast(Of String)().ToArray()
        Loop
        ' Each tip is the property's name and its value, in the order set for the setting.
        Assert.Equal({"(Type): System.Windows.Forms.Button", "Name: btnOK", "Text: OK"}, aTips)
        ' The design surface goes now: its finalizer fails under Mono.
        CType(oHost.GetService(GetType(ComponentModel.Design.DesignSurface)), ComponentModel.Design.DesignSurface).Dispose()
    End Sub

    ' MainCommandbar: Statistics
    <Fact>
    Public Sub StatisticsCountsTheLinesAndMembersOfTheScopeChosen()
        ' A comment line goes above Run and a blank line below its header: 7 lines, with 5 of
        ' code, 1 comment and 1 blank.
        Start("Sample.vb", S_VB.Replace("    Public Sub Run()" & vbCrLf, "    ' Runs." & vbCrLf & "    Public Sub Run()" & vbCrLf & vbCrLf))
        Dim asCounts() As String = Nothing

        Dim aShown = Exec("Statistics",
            Sub(f)
                ' The first form is the scope dialog; setting DialogResult to OK closes it and
                ' opens the results form.
                If f.Name = "CodeStatisticsScope" Then
                    ' optScope0 is the scope that the second window's title names as the active
                    ' document.
                    CType(f.Controls("optScope0"), RadioButton).Checked = True
                    f.DialogResult = DialogResult.OK
                Else
                    ' Any form after the scope dialog is the results window, whose counts are read
                    ' before Shown closes it.
                    asCounts = CType(f.Controls("lstCounts"), ListBox).Items.Cast(Of String)().ToArray()
                End If
            End Sub)

        Assert.Equal({"Code Statistics", "Code Statistics - Active document"}, aShown)
        Assert.Equal({"Files: 1", "Lines: 7", "Code lines: 5", "Comment lines: 1", "Blank lines: 1", "Types: 1", "Members: 1"}, asCounts)
    End Sub

    ' MainCommandbar's Strings Review (the review strings component)
    <Fact>
    Public Sub ReviewStringsListsTheStringsOfTheDocumentInItsResultsWindow()
        Start("Greeter.vb", "Public Class Greeter" & vbCrLf & "    Public Function Hello() As String" & vbCrLf & "        Return ""Hello, "" & ""World""" & vbCrLf & "    End Function" & vbCrLf & "End Class" & vbCrLf)

        Dim aShown = Exec("ReviewStrings")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Dim oWindow = m_oIde.ToolWindowsMade.Single(Function(w) w.Caption.StartsWith("Strings Review"))
        Dim oList = CType(CType(oWindow.Object, Control).Controls.Find("lvwResults", True).Single(), ListView)
        Assert.True(oWindow.Visible)
        ' Each row's line, column and string text are read from subitems 1 to 3.
        Assert.Equal({"3:16:""Hello, """, "3:28:""World"""}, oList.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text & ":" & i.SubItems(2).Text & ":" & i.SubItems(3).Text).ToArray())
    End Sub

    ' CbrCommentingTools, through the regular comments component
    <Fact>
    Public Sub InsertMemberHeaderWritesTheTemplateAboveTheMemberAtTheCaret()
        Start("Sample.vb", S_VB)
        m_oIde.MoveTo(3, 9)

        Dim aShown = Exec("InsertMemberHeader")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        ' The header takes the member's name, the user's name and the date of today, so the
        ' expected text is built from the same values.
        Assert.Equal(S_VB.Replace("    Public Sub Run()", "    ' Member: Run" & vbCrLf & "    ' Author: " & Environment.UserName & vbCrLf &
                                  "    ' Created: " & Date.Now.ToShortDateString() & vbCrLf & "    Public Sub Run()"), m_oIde.ActiveText)
    End Sub

    ''' <summary>With the Code Explorer made, closing the other windows syncs it to the active document's item without an error.</summary>
    <Fact>
    Public Sub CodeExplorerSyncsToTheActiveDocumentWithoutAnError()
        Start("Sample.vb", S_VB)
        ' The Code Explorer is made first, so the command that closes the other windows has to
        ' sync it.
        Exec("CodeExplorer")

        Dim aShown = Exec("CloseAllDocumentWindowsExceptActive")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.True(m_oIde.ToolWindowsMade.Single(Function(w) w.Caption.StartsWith("Code Explorer")).Visible)
    End Sub

    ''' <summary>The AutoText manager leaves the databases open for the Code Library Explorer that follows it.</summary>
    <Fact>
    Public Sub CodeLibraryExplorerShowsAfterTheAutoTextManager()
        Start("Sample.vb", S_VB)
        ' The AutoText manager, closed unchanged, had emptied the databases that the Code Library Explorer reads.
        Exec("AutoTextManager")

        Dim aShown = Exec("CodeLibraryManager")

        Assert.True(aShown.Count = 0, String.Join(vbLf, aShown))
        Assert.True(m_oIde.ToolWindowsMade.Single(Function(w) w.Caption.StartsWith("Code Library Explorer")).Visible)
    End Sub

    ' CbrManagers: the AutoText manager's window writes to the personal database at once.
    <Fact>
    Public Sub AutoTextManagerSavesTheEntriesChangedAddedAndDeleted()
        Start("Sample.vb", S_VB)
        Dim oDbServer = CType(GlobalField("g_oDbServer").GetValue(Nothing), SyvoRix.CodeSMART2008_2K5.Globals.DbServer)
        ' The msg and cw entries are saved first, so the Finally block can put them back as they
        ' were.
        Dim aSaved As List(Of Object()) = MsgEntries(oDbServer.gDbCode, False)
        Try
            Dim aShown = Exec("AutoTextManager", Sub(f)
                                                     Dim lvwItems = CType(f.Controls("lvwItems"), ListView)
                                                     ' Selects the msg entry of Visual Basic, gives it
                                                     ' new code and saves it.
                                                     lvwItems.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "msg" AndAlso i.SubItems(1).Text = "Visual Basic").Selected = True
                                                     f.Controls("txtCode").Text = "Console.WriteLine()"
                                                     CType(f.Controls("btnSave"), Button).PerformClick()
                                                     ' Adds the alias cw, with the same code still in the
                                                     ' code box.
                                                     f.Controls("txtAlias").Text = "cw"
                                                     CType(f.Controls("btnAdd"), Button).PerformClick()
                                                     ' The msg entry for Visual C# is then deleted.
                                                     lvwItems.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "msg" AndAlso i.SubItems(1).Text = "Visual C#").Selected = True
                                                     CType(f.Controls("btnDelete"), Button).PerformClick()
                                                 End Sub)

            Assert.Equal({"AutoText Manager - by CodeSMART"}, aShown)
            ' Only two entries stay, both with the same first value: msg with its new code and the
            ' added cw.
            Assert.Equal({"1 msg: Console.WriteLine()", "1 cw: Console.WriteLine()"}, MsgEntries(oDbServer.gDbCode, False).Select(Function(o) o(0).ToString() & " " & CStr(o(1)) & ": " & CStr(o(2))))
        Finally
            ' The personal database outlives the test: its entries go back as they were.
            MsgEntries(oDbServer.gDbCode, True)
            Dim rs As DAO.Recordset = oDbServer.gDbCode.OpenRecordset("MacroDefs", DAO.RecordsetTypeEnum.dbOpenTable)
            For Each aEntry In aSaved
                rs.AddNew()
                rs.Fields("LangID").Value = aEntry(0)
                rs.Fields("Alias").Value = aEntry(1)
                rs.Fields("Code").Value = aEntry(2)
                rs.Fields("Enabled").Value = aEntry(3)
                rs.Update()
            Next
            rs.Close()
        End Try
    End Sub

    ''' <summary>The AutoText entries msg and cw (LangID, Alias, Code, Enabled); deleted if asked.</summary>
    Private Shared Function MsgEntries(ByVal db As DAO.Database, ByVal bDelete As Boolean) As List(Of Object())
        ' Reads every row of MacroDefs in table order and keeps those whose Alias is msg or cw, as
        ' their four values.
        Dim aEntries As New List(Of Object())
        Dim rs As DAO.Recordset = db.OpenRecordset("MacroDefs", DAO.RecordsetTypeEnum.dbOpenTable)
        Do While Not rs.EOF
            ' The aliases are compared as typed, in the same case.
            If {"msg", "cw"}.Contains(CStr(rs.Fields("Alias").Value)) Then
                aEntries.Add({rs.Fields("LangID").Value, rs.Fields("Alias").Value, rs.Fields("Code").Value, rs.Fields("Enabled").Value})
                If bDelete Then rs.Delete() Else rs.MoveNext()
            Else
                rs.MoveNext()
            End If
        Loop
        ' The recordset is closed before the rows are returned; the values in the arrays no longer
        ' depend on it.
        rs.Close()
        Return aEntries
    End Function

    ' The SmartComplete manager's OK turns the list off, which the keyboard hook learns at once.
    <Fact>
    Public Sub SmartCompleteManagerTurnsTheListOff()
        Start("Sample.vb", S_VB)
        Try
            ' Clearing the checkbox and clicking OK turns the list off, which the typing below
            ' must show at once.
            Dim aShown = Exec("SmartCompleteManager", Sub(f)
                                                          CType(f.Controls("chkEnable"), CheckBox).Checked = False
                                                          CType(f.Controls("btnOK"), Button).PerformClick()
                                                      End Sub)
            ' The same keys that open the list in
            ' TypingTheStartOfAStatementListsItAndTabPutsItInTheWordsPlace open nothing now.
            TypeAt(4, 1, "        sel")

            Assert.Equal({"SmartComplete Manager - by CodeSMART"}, aShown)
            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) f.Name = "SmartComplete" AndAlso f.Visible)
        Finally
            ' The setting is removed in Finally, so later tests start with the list in its default
            ' state.
            Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 2009 for VS.NET\TextSuggest")
                oKey.DeleteValue("EnableTextSuggestList", False)
            End Using
        End Try
    End Sub

    ' CbrXMLComments: the templates manager saves the template changed in the team database.
    <Fact>
    Public Sub CustomizeXmlCommentTemplatesSavesTheMethodsTemplate()
        Start("Sample.vb", S_VB)
        Dim oDbServer = CType(GlobalField("g_oDbServer").GetValue(Nothing), SyvoRix.CodeSMART2008_2K5.Globals.DbServer)
        Dim rs As DAO.Recordset = oDbServer.gDbTeam.OpenRecordset("XMLComments", DAO.RecordsetTypeEnum.dbOpenTable)
        ' The index must be set before Seek; Seek with "=" finds the row whose key is 9, and
        ' NoMatch tells whether there was one.
        rs.Index = "XMLCommentID"
        rs.Seek("=", 9)
        ' A missing row is saved as Nothing, so the restore below deletes the row the test made
        ' instead of editing it.
        Dim oSaved As Object = If(rs.NoMatch, Nothing, rs.Fields("Comment").Value)
        rs.Close()

        Dim aShown = Exec("CustomizeXMLCommentTemplates", Sub(f)
                                                                  ' Picks the Method kind, whose template is the row
                                                                  ' read above and written again here.
                                                                  CType(f.Controls("cboKind"), ComboBox).SelectedItem = "Method"
                                                                  f.Controls("txtTemplate").Text = "<summary>Runs.</summary>"
                                                                  CType(f.Controls("btnOK"), Button).PerformClick()
                                                              End Sub)

        ' Read again after the manager closed, to see what it wrote.
        rs = oDbServer.gDbTeam.OpenRecordset("XMLComments", DAO.RecordsetTypeEnum.dbOpenTable)
        rs.Index = "XMLCommentID"
        rs.Seek("=", 9)
        Dim sComment As String = CStr(rs.Fields("Comment").Value)
        ' The team database outlives the test: the template goes back as it was.
        If oSaved Is Nothing Then
            rs.Delete()
        Else
            rs.Edit()
            rs.Fields("Comment").Value = oSaved
            rs.Update()
        End If
        rs.Close()
        ' Only the templates window is shown, and the Method template is the text typed in the
        ' manager.
        Assert.Equal({"XML Comment Templates"}, aShown)
        Assert.Equal("<summary>Runs.</summary>", sComment)
    End Sub

End Class
