Imports System.ComponentModel.Design
Imports System.IO
Imports SyvoRix.CodeSMART10.Connector
Imports VisualStudioStandIn
Imports Xunit

''' <summary>
''' Part 049 (SyvoRix.CodeSMART10.Connector), the CodeSMART 10 add-in, as Visual Studio runs it on the stand-in IDE:
''' OnConnection at startup and OnStartupComplete, then OnBeginShutdown and OnDisconnection. The evaluation check stays
''' in force: a command through Connect.Exec shows the unregistered warning, and each command bar's test begins behind
''' the check, calling the member that the bar's dispatch reaches for the command once the check is passed.
''' </summary>
Public Class SyvoRixCodeSMART10ConnectorTests
    Implements IDisposable

    ''' <summary>
    ''' The prefix of every command name the add-in registers. Exec and CommandNames take the full
    ''' name, for example "AxtCS10.Connect.SwitchAssignmentValues".
    ''' </summary>
    Private Const S_PROGID As String = "AxtCS10.Connect."
    ''' <summary>
    ''' Used for the add-in's private instance fields and methods read by reflection. The command
    ''' bar fields themselves are public and are read with GetField without flags.
    ''' </summary>
    Private Const F_PRIVATE As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    ''' <summary>
    ''' Replaced by each Start; every test's document and editor state are read through it.
    ''' </summary>
    Private m_oIde As StandInIde
    ''' <summary>
    ''' Nothing whenever no add-in is connected. Shutdown tests for this, so Dispose after a test's
    ''' own Shutdown does nothing more.
    ''' </summary>
    Private m_oConnect As Connect
    ''' <summary>
    ''' Every modal form Shown has seen, kept across calls so that Dispose can dispose them all at
    ''' the end of the test.
    ''' </summary>
    Private ReadOnly m_aAnswered As New List(Of Form)

    ''' <summary>The add-in's globals (module GlobalTypes), as the test reads them.</summary>
    Private Shared Function GlobalField(ByVal sName As String) As Reflection.FieldInfo
        ' Looks up a public shared field of the GlobalTypes module by name. GetField gives Nothing
        ' for a name that is a property, which is why g_oXMLAnalyzer is read through GetProperty
        ' on its declaring type.
        Return GetType(Connect).Assembly.GetType("SyvoRix.CodeSMART10.Connector.GlobalTypes").GetField(sName)
    End Function

    ''' <summary>Visual Studio starting with the add-in over a file of the given text.</summary>
    Private Sub Start(ByVal sFileName As String, ByVal sText As String)
        ' Runs before the registry settings are written and the IDE is opened, so it is in place
        ' by the time StartAddIn creates the Connect.
        ComStandIns.ComStandIns.Register()
        ' The installer's AppPath: the add-in's folder.
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 10\Settings")
            ' AppPath points at the folder of the Connect assembly, so the add-in finds its files
            ' beside the test's build output.
            oKey.SetValue("AppPath", Path.GetDirectoryName(GetType(Connect).Assembly.Location))
        End Using
        ' The automatic update check is off (the Web Update pane's setting): the start asks no server.
        Using oKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\SyvoRix\CodeSMART 10\WebUpdate")
            ' Every Start writes 0, so no test reaches a server unless it sets Enable back to 1
            ' itself after Start, as the web update test does.
            oKey.SetValue("Enable", 0)
        End Using
        ' The folder from IdeFolder is combined with the file name, and the IDE opens that file as
        ' the active document the tests edit.
        Dim sFolder As String = IdeFolder(sFileName, sText)
        m_oIde = StandInIde.Open(Path.Combine(sFolder, sFileName))
        StartAddIn()
    End Sub

    ''' <summary>The IDE loading the add-in: OnConnection at startup and OnStartupComplete.</summary>
    Private Sub StartAddIn()
        ' A fresh Connect on each load. The menu test calls StartAddIn a second time in the same
        ' IDE to show the new instance takes over the existing menu.
        m_oConnect = New Connect()
        ' The ProgID without S_PROGID's trailing dot.
        Dim oAddIn As EnvDTE.AddIn = m_oIde.AddAddIn("AxtCS10.Connect", m_oConnect)
        Dim aCustom As Array = New Object() {}
        Dim aShown = Shown(Sub()
                               ' Startup mode runs OnConnection and OnStartupComplete in the same
                               ' order as the IDE, both inside Shown, so any window either one
                               ' opens is recorded.
                               m_oConnect.OnConnection(m_oIde.Dte, Extensibility.ext_ConnectMode.ext_cm_Startup, oAddIn, aCustom)
                               m_oConnect.OnStartupComplete(aCustom)
                           End Sub)
        ' A clean start shows no window at all; any message box during loading fails the test
        ' here.
        Assert.Empty(aShown)
    End Sub

    Private Sub Shutdown()
        If m_oConnect Is Nothing Then Return
        Dim aCustom As Array = New Object() {}
        ' Begin-shutdown before disconnection in host-shutdown mode, as the IDE does on exit. The
        ' status bar text and the cleared tool window global are checked after this pair.
        m_oConnect.OnBeginShutdown(aCustom)
        m_oConnect.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, aCustom)
        ' Cleared so later Shutdown or Dispose calls return at the guard above.
        m_oConnect = Nothing
    End Sub

    ''' <summary>Shuts the add-in down, and disposes the windows answered (closed, not disposed): a finalizer of one that
    ''' owns a message box would lay it out at exit, after Mono's graphics library is gone.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The add-in is unloaded first, then every answered form is disposed, including forms
        ' closed long before.
        Shutdown()
        m_aAnswered.ForEach(Sub(o) o.Dispose())
    End Sub

    ''' <summary>
    ''' Runs the command; each modal window that it shows is handed to Answer (if given) and closed. Gives the windows'
    ''' titles and, for a message box, its text.
    ''' </summary>
    Private Function Shown(ByVal Command As Action, Optional ByVal Answer As Action(Of Form) = Nothing) As List(Of String)
        Dim aShown As New List(Of String)
        ' A WinForms timer ticks through the message loop of this thread, so its Tick runs while a
        ' modal form's own loop is running inside Command. Every 50 ms it looks for a form to
        ' answer.
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    ' Takes the first open form that is both modal and visible; a
                                    ' tick with no such form does nothing.
                                    Dim oForm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                    If oForm Is Nothing Then Return
                                    ' Only a message box has the private field msgbox_text. Other
                                    ' forms give Nothing and add just their title, for example
                                    ' "Naming Standards Manager", against "CodeSMART: This feature
                                    ' is not available in the unregistered version."
                                    Dim oText = oForm.GetType().GetField("msgbox_text", F_PRIVATE)
                                    aShown.Add(oForm.Text & If(oText Is Nothing, "", ": " & CStr(oText.GetValue(oForm))))
                                    ' Recorded before Answer runs, so the form is disposed at the
                                    ' end even if Answer throws.
                                    m_aAnswered.Add(oForm)
                                    If Answer IsNot Nothing Then Answer(oForm)
                                    ' Answer may already have closed the form by clicking OK.
                                    ' Otherwise Close ends the modal loop, so the command
                                    ' continues instead of waiting for input.
                                    If oForm.Visible Then oForm.Close()
                                End Sub
        oTimer.Start()
        ' Runs synchronously on this thread; the timer fires only while the command pumps
        ' messages, inside a modal loop or DoEvents.
        Command()
        ' Disposed once the command returns, so this call's handler answers no form shown by a
        ' later call.
        oTimer.Dispose()
        Return aShown
    End Function

    ''' <summary>
    ''' Runs, behind the evaluation check, the member that the command bar (a field of the add-in's SubsystemCommandbars)
    ''' calls for a command once the check is passed.
    ''' </summary>
    Private Function Run(ByVal sBar As String, ByVal sMember As String, Optional ByVal Answer As Action(Of Form) = Nothing, Optional ByVal aArgs() As Object = Nothing) As List(Of String)
        ' The path goes Connect._csAddin, then m_oMainCommandbar, then _cbrs, then the public
        ' field named by sBar, then that object's private method named by sMember. Calling the
        ' method directly skips the dispatch and the evaluation check in front of it.
        Dim oAddin As Object = GetType(Connect).GetField("_csAddin", F_PRIVATE).GetValue(m_oConnect)
        Dim oSystem As Object = oAddin.GetType().GetField("m_oMainCommandbar", F_PRIVATE).GetValue(oAddin)
        Dim oBars As Object = oSystem.GetType().GetField("_cbrs", F_PRIVATE).GetValue(oSystem)
        Dim oBar As Object = oBars.GetType().GetField(sBar).GetValue(oBars)
        ' aArgs is Nothing for members without parameters. The member's own return value is
        ' dropped; only the windows it shows come back.
        Return Shown(Sub() oBar.GetType().GetMethod(sMember, F_PRIVATE).Invoke(oBar, aArgs), Answer)
    End Function

    Private Const S_VB As String = "Public Class Sample" & vbCrLf & _
        "    Public Sub Run()" & vbCrLf & _
        "        Dim a As Integer = 1" & vbCrLf & _
        "        Dim b As Integer = 2" & vbCrLf & _
        "        a = b" & vbCrLf & _
        "    End Sub" & vbCrLf & _
        "End Class" & vbCrLf

    Private Const S_CS As String = "namespace Shop" & vbCrLf & _
        "{" & vbCrLf & _
        "    public class Order" & vbCrLf & _
        "    {" & vbCrLf & _
        "        private int number;" & vbCrLf & _
        vbCrLf & _
        "    }" & vbCrLf & _
        "}" & vbCrLf

    <Fact>
    Public Sub StartupMakesTheBarsCommandsSettingsAndDatabasesAndShutdownUnloads()
        Start("Sample.vb", S_VB)

        Assert.Contains("CodeSMART Code Edit Tools", m_oIde.CommandBarNames)
        Assert.Contains("CodeSMART Result Pane Menu", m_oIde.CommandBarNames)
        Assert.Contains(S_PROGID & "SwitchAssignmentValues", m_oIde.CommandNames)
        Assert.Contains(S_PROGID & "NewLongOrSQLString", m_oIde.CommandNames)
        Dim oHKCU = CType(GlobalField("g_oAppSettings_HKCU").GetValue(Nothing), DraraRen.CAppSettings)
        Assert.Equal("CodeSMART 10", oHKCU.AppName)
        Assert.Equal(DraraRen.ESettingsRoot.eSettingsRoot_HKeyLocalMachine, CType(GlobalField("g_oAppSettings_HKLM").GetValue(Nothing), DraraRen.CAppSettings).RootKey)
        Dim oDbServer = CType(GlobalField("g_oDbServer").GetValue(Nothing), SyvoRix.CodeSMART10.Globals.DbServer)
        ' InsureDbOpened(False) must report the databases open, and the team database must then
        ' have an EHTemplates table to open.
        Assert.True(oDbServer.InsureDbOpened(False))
        Assert.NotNull(oDbServer.gDbTeam.OpenRecordset("EHTemplates", DAO.RecordsetTypeEnum.dbOpenTable))

        Shutdown()

        ' The status bar message and the cleared g_oToolWindows global show that OnBeginShutdown
        ' and OnDisconnection both ran.
        Assert.Equal("CodeSMART successfully unloaded.", m_oIde.Dte.StatusBar.Text)
        Assert.Null(GlobalField("g_oToolWindows").GetValue(Nothing))
    End Sub

    <Fact>
    Public Sub TheUISetupPassReleasesItsSettingsWhenItCompletes()
        Start("Sample.vb", S_VB)
        Shutdown()
        m_oConnect = New Connect()
        Dim aCustom As Array = New Object() {}

        ' A UISetup connection is followed directly by the UISetupComplete disconnection, with no
        ' OnStartupComplete between them. Afterwards the HKCU settings global must be Nothing
        ' again.
        m_oConnect.OnConnection(m_oIde.Dte, Extensibility.ext_ConnectMode.ext_cm_UISetup, m_oIde.AddAddIn("AxtCS10.Connect", m_oConnect), aCustom)
        m_oConnect.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_UISetupComplete, aCustom)
        m_oConnect = Nothing

        Assert.Null(GlobalField("g_oAppSettings_HKCU").GetValue(Nothing))
    End Sub

    <Fact>
    Public Sub ASecondStartInTheSameIdeKeepsOneCodeSMARTMenuWhoseControlsReachTheNewConnect()
        Start("Sample.vb", S_VB)
        Dim oMenuBar = CType(m_oIde.Dte.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars).ActiveMenuBar
        ' Kept as a function, not a value, so each call finds the &CodeSMART popup again after the
        ' restart instead of reusing the first control.
        Dim Menu = Function() CType(oMenuBar.Controls.Cast(Of Microsoft.VisualStudio.CommandBars.CommandBarControl)().Single(Function(c) c.Caption = "&CodeSMART"), Microsoft.VisualStudio.CommandBars.CommandBarPopup)
        ' The entry count before the restart; an equal count afterwards shows the second start
        ' added no duplicate entries.
        Dim iEntries = Menu().CommandBar.Controls.Count
        Shutdown()

        ' Only StartAddIn, not Start: the same IDE, registry and document, with a new Connect.
        StartAddIn()

        Assert.Equal(iEntries, Menu().CommandBar.Controls.Count)
        ' A click on the CodeMAP entry runs its command through the evaluation check of the Connect loaded now.
        Dim aShown = Shown(Sub() Menu().CommandBar.Controls("&CodeMAP").Execute())
        ' The warning shows that the old menu entry's click reached the evaluation check of the
        ' Connect loaded second.
        Assert.Equal({"CodeSMART: This feature is not available in the unregistered version."}, aShown)
    End Sub

    ''' <summary>The rows of a result pane (a tool window whose caption starts so): file name, then the other columns.</summary>
    Private Function Rows(ByVal sCaption As String) As String()
        ' The last tool window whose caption starts with the text, so repeated runs read the
        ' newest pane.
        Dim oPane = CType(m_oIde.ToolWindowsMade.Last(Function(w) w.Caption.StartsWith(sCaption)).Object, Control)
        Dim oList = CType(oPane.Controls.Find("lvwResults", True).Single(), ListView)
        ' Each row is the first column's file name, then the other columns joined by ":". For
        ' example, a full path to Sample.vb, then 3, 13 and "Dim a As Integer = 1", gives
        ' "Sample.vb:3:13:Dim a As Integer = 1".
        Return oList.Items.Cast(Of ListViewItem)().Select(Function(i) Path.GetFileName(i.SubItems(0).Text) & ":" & String.Join(":", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Skip(1).Select(Function(c) c.Text))).ToArray()
    End Function

    <Fact>
    Public Sub CommandsBehindTheEvaluationCheckShowTheWarningAndChangeNothing()
        Start("Sample.vb", S_VB)
        m_oIde.MoveTo(5, 1)
        Dim bHandled As Boolean

        Dim aShown = Shown(Sub() m_oConnect.Exec(S_PROGID & "SwitchAssignmentValues", EnvDTE.vsCommandExecOption.vsCommandExecOptionDoDefault, Nothing, Nothing, bHandled))

        ' The command counts as handled even though the check refused it, and the text stays as it
        ' was.
        Assert.True(bHandled)
        Assert.Equal({"CodeSMART: This feature is not available in the unregistered version."}, aShown)
        Assert.Equal(S_VB, m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub CodeBuildersSwitchTheAssignmentAtTheCaret()
        Start("Sample.vb", S_VB)
        m_oIde.MoveTo(5, 1)

        ' The three arguments fill the click handler's parameter list. No window is expected.
        Assert.Empty(Run("oCbrCodeBuilders", "cbeSwitchAssignmentValues_Click", aArgs:={Nothing, False, False}))

        Assert.Equal(S_VB.Replace("        a = b", "        b = a"), m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub ErrorHandlingNumbersTheLinesOfTheMember()
        Start("Sample.vb", S_VB)
        m_oIde.MoveTo(3, 1)

        Assert.Empty(Run("oCbrErrorHandling", "InsertLineNumbers"))

        Assert.Contains("        10: Dim a As Integer = 1" & vbCrLf & "        20: Dim b As Integer = 2", m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub CommentingToolsCommentTheSelectionThroughTheEditor()
        Start("Sample.vb", S_VB)
        m_oIde.MoveTo(3, 1)

        Run("oCbrCommentingTools", "CommentBlock")

        ' The command hands the work to the IDE's Edit.CommentSelection rather than editing the
        ' text itself; it is the only command recorded.
        Assert.Equal({"Edit.CommentSelection"}, m_oIde.ExecutedCommands)
    End Sub

    <Fact>
    Public Sub XmlCommentsWriteTheTemplateAboveTheMethodAtTheCaret()
        Start("Sample.vb", S_VB)
        m_oIde.MoveTo(3, 9)

        Assert.Empty(Run("oCbrXMLComments", "InsertXmlComment"))

        Assert.Equal(S_VB.Replace("    Public Sub Run()", "    ''' <summary>" & vbCrLf & "    '''     " & vbCrLf & "    ''' </summary>" & vbCrLf & "    Public Sub Run()"), m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub CloseWindowsClosesTheCodeWindows()
        Start("Sample.vb", S_VB)

        Assert.Empty(Run("oCbrCloseWindows", "CloseCodeWindows"))

        Assert.Equal(0, m_oIde.Dte.Documents.Count)
    End Sub

    <Fact>
    Public Sub ExtendedFindListsTheWordAtTheCaret()
        Start("Sample.vb", S_VB)
        m_oIde.MoveTo(5, 9)

        Assert.Empty(Run("oCbrExtendedFind", "PerformFindLocally", aArgs:={False, 1S}))

        Assert.Equal({"Sample.vb:3:13:Dim a As Integer = 1", "Sample.vb:5:9:a = b"}, Rows("Find & Replace 1"))
    End Sub

    <Fact>
    Public Sub BookmarksInsertABookmarkAndListTheBookmarkComments()
        Start("Sample.vb", S_VB.Replace("        a = b", "        ' TODO: check b" & vbCrLf & "        a = b"))

        m_oIde.MoveTo(3, 9)
        Run("oCbrBookmarks", "InsertBookmark")
        Run("oCbrBookmarks", "FindBookmarks")

        Assert.Equal({"Sample.vb:3:BOOKMARK:", "Sample.vb:6:TODO:check b"}, Rows("Find Bookmarks"))
    End Sub

    <Fact>
    Public Sub ManagersOpenTheUIStandardPropertiesManager()
        Start("Sample.vb", S_VB)

        Assert.Equal({"UI Standard Properties Manager"}, Run("oCbrManagers", "UIStdProps"))
    End Sub

    <Fact>
    Public Sub StandardNamesOpenTheNamingStandardsManager()
        Start("Sample.vb", S_VB)

        Assert.Equal({"Naming Standards Manager"}, Run("oCbrStandards", "StandardsManager"))
    End Sub

    <Fact>
    Public Sub AdvancedCodeBuildersWriteTheCustomAttributeClassNamedInTheWizard()
        Start("Order.cs", S_CS)
        m_oIde.MoveTo(6, 1)

        Dim aShown = Run("oCbrAdvCodeBuilders", "InsertCustomAttributeClass",
            Sub(f)
                CType(f.Controls.Find("txtClassName", True)(0), TextBox).Text = "AuditAttribute"
                CType(f.Controls.Find("cmdInsert", True)(0), Button).PerformClick()
            End Sub)

        ' The code is written with the line breaks of the machine the add-in runs on.
        Dim sText As String = m_oIde.ActiveText.Replace(vbCr, "")
        Assert.Equal({"Insert Custom Attribute Class"}, aShown)
        Assert.Contains("        [AttributeUsage(AttributeTargets.All, AllowMultiple = true, Inherited = true)]" & vbLf &
                        "        public class AuditAttribute : System.Attribute" & vbLf, sText)
        Assert.Contains("            public AuditAttribute()" & vbLf, sText)
        Assert.EndsWith("#endregion //('AuditAttribute' custom attribute class)" & vbLf & vbLf & "    }" & vbLf & "}" & vbLf, sText)
    End Sub

    <Fact>
    Public Sub McpBuffersPasteTheTextCopiedIntoABuffer()
        Start("Sample.vb", S_VB)
        m_oIde.Select(5, 9, 5, 14)

        Run("oCbrMcpBuffers", "CopyBuffer", aArgs:={"CopyBuffer3"})
        m_oIde.MoveTo(3, 1)
        Run("oCbrMcpBuffers", "PasteBuffer", aArgs:={"PasteBuffer3"})

        Assert.Equal(S_VB.Replace("        Dim a", "a = b        Dim a"), m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub DesignerToolsSetTheTabOrderChosenInTheTabOrderDesigner()
        Start("Form1.vb", "Public Class Form1" & vbCrLf & "End Class" & vbCrLf)
        ' Form1 is built in code: the root is named, then a text box and a button are created
        ' through the host, so each gets a site in its container.
        Dim oHost = CType(m_oIde.Dte.ActiveDocument.ProjectItem.Open(EnvDTE.Constants.vsViewKindDesigner).Object, IDesignerHost)
        oHost.RootComponent.Site.Name = "Form1"
        Dim txtX = CType(oHost.CreateComponent(GetType(TextBox), "txtName"), TextBox)
        Dim btnX = CType(oHost.CreateComponent(GetType(Button), "btnOK"), Button)
        ' Added text box first, then button. After btnUp moves the selected button up and Apply
        ' runs, btnOK has TabIndex 0 and txtName has 1.
        CType(oHost.RootComponent, Form).Controls.AddRange({txtX, btnX})
        ' The selected component is the one the tab order window moves.
        CType(btnX.Site.GetService(GetType(ISelectionService)), ISelectionService).SetSelectedComponents({btnX})

        ' The control selected on the designer is moved up in the list; Apply sets the order.
        Run("oCbrDesignerTools", "TabOrderDesigner",
            Sub(f)
                CType(f.Controls.Find("btnUp", True)(0), Button).PerformClick()
                CType(f.Controls.Find("btnApply", True)(0), Button).PerformClick()
            End Sub)

        Assert.Equal({1, 0}, {txtX.TabIndex, btnX.TabIndex})
        ' The design surface goes now: its finalizer fails under Mono.
        CType(oHost.GetService(GetType(DesignSurface)), DesignSurface).Dispose()
    End Sub

    <Fact>
    Public Sub OutliningPutsTheSelectedLinesInARegionNamedInItsWindow()
        Start("Sample.vb", S_VB)
        m_oIde.Select(3, 1, 4, 29)

        Dim aShown = Run("oCbrOutlining", "CreateRegion",
            Sub(f)
                CType(f.Controls.Find("txtName", True)(0), TextBox).Text = "Locals"
                CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
            End Sub)

        Assert.Equal({"Create Region From Selection"}, aShown)
        Assert.Equal(S_VB.Replace("        Dim a", "        #Region ""Locals""" & vbCrLf & "        Dim a").Replace("= 2" & vbCrLf, "= 2" & vbCrLf & "        #End Region" & vbCrLf), m_oIde.ActiveText)
    End Sub

    <Fact>
    Public Sub CodeFlowShowsTheFlowOfTheMethodAtTheCaret()
        Start("Flow.vb", "Public Class Flow" & vbCrLf & "    Public Sub Run(ByVal n As Integer)" & vbCrLf & "        If n > 0 Then" & vbCrLf &
              "            Return" & vbCrLf & "        End If" & vbCrLf & "    End Sub" & vbCrLf & "End Class" & vbCrLf)
        m_oIde.MoveTo(3, 9)

        Assert.Empty(Run("oCbrCodeFlow", "ParseMethod_Click"))

        Dim oPane = CType(m_oIde.ToolWindowsMade.Single(Function(w) w.Caption = "Code Flow").Object, Control)
        ' One root node for the method. The If and the Return nested under it are children, each
        ' prefixed by its line number.
        Dim oRoot = CType(oPane.Controls.Find("tvwFlow", True).Single(), TreeView).Nodes.Cast(Of TreeNode)().Single()
        Assert.Equal("Run", oRoot.Text)
        Assert.Equal("3: If n > 0 Then", oRoot.Nodes(0).Text)
        Assert.Equal("4: Return", oRoot.Nodes(0).Nodes(0).Text)
    End Sub

    <Fact>
    Public Sub WindowLayoutsKeepTheLayoutSavedInTheManager()
        Start("Sample.vb", S_VB)
        Dim asListed() As String = Nothing

        Dim aShown = Run("oCbrWindowLayouts", "WindowLayoutsManager",
            Sub(f)
                CType(f.Controls.Find("txtName", True)(0), TextBox).Text = "Coding"
                CType(f.Controls.Find("btnSave", True)(0), Button).PerformClick()
                ' Read inside the Answer after Save, while the window is still open, to check that
                ' the list updates at once.
                asListed = CType(f.Controls.Find("lstLayouts", True)(0), ListBox).Items.Cast(Of String)().ToArray()
            End Sub)

        Assert.Equal({"Window Layouts Manager"}, aShown)
        Assert.Contains("Coding", asListed)
        Dim oHKCU = CType(GlobalField("g_oAppSettings_HKCU").GetValue(Nothing), DraraRen.CAppSettings)
        ' Layout names are stored as one "|"-separated string under WindowLayouts\Names.
        Assert.Contains("Coding", CStr(oHKCU.GetSetting("WindowLayouts", "Names", "")).Split("|"c))
    End Sub

    <Fact>
    Public Sub CustomCodeInsertsTheLibraryItemInEachMemberOfTheDocumentAndRemovesIt()
        ' A Total function is added before End Class, so the document has two members for the
        ' insert to visit.
        Start("Sample.vb", S_VB.Replace("End Class", "    Public Function Total() As Integer" & vbCrLf & "        Return 1" & vbCrLf & "    End Function" & vbCrLf & "End Class"))
        ' An item of the code library, in the personal database's table where the Code Library Explorer keeps it.
        Dim oDb = CType(GlobalField("g_oDbServer").GetValue(Nothing), SyvoRix.CodeSMART10.Globals.DbServer).gDbCode
        ' Creates the CodeLibrary table only when it is missing. The fields ending in ID are
        ' dbLong and the others are dbMemo.
        If Not oDb.TableDefs.Cast(Of DAO.TableDef)().Any(Function(t) t.Name = "CodeLibrary") Then
            Dim oTable = oDb.CreateTableDef("CodeLibrary")
            For Each sField In {"ItemID", "ParentID", "Name", "Code"}
                oTable.Fields.Append(oTable.CreateField(sField, If(sField.EndsWith("ID"), DAO.DataTypeEnum.dbLong, DAO.DataTypeEnum.dbMemo)))
            Next
            oDb.TableDefs.Append(oTable)
        End If
        Dim rs = oDb.OpenRecordset("CodeLibrary", DAO.RecordsetTypeEnum.dbOpenTable)
        ' A top-level item (ParentID 0) whose code uses {MemberName}; the insert replaces the
        ' placeholder per member.
        rs.AddNew() : rs.Fields("ItemID").Value = 1049 : rs.Fields("ParentID").Value = 0 : rs.Fields("Name").Value = "Trace entry" : rs.Fields("Code").Value = "Trace.WriteLine(""{MemberName}"")" : rs.Update() : rs.Close()
        Dim sBefore = m_oIde.ActiveText

        ' The same answer is used for both insert and remove: current document scope and the item
        ' chosen by name.
        Dim Choose As Action(Of Form) = Sub(f)
                                            CType(f.Controls("cboScope"), ComboBox).SelectedItem = "Current document"
                                            CType(f.Controls("lstSchemes"), ListBox).SelectedItem = "Trace entry"
                                            CType(f.Controls("cmdOK"), Button).PerformClick()
                                        End Sub

        Assert.Equal({"Insert Iterative Code"}, Run("oCbrCustomCode", "CustomCodeInsert", Choose))
        ' Run gets Trace.WriteLine("Run") after its header, and Total gets
        ' Trace.WriteLine("Total") before its Return.
        Assert.Equal(sBefore.Replace("Sub Run()" & vbCrLf, "Sub Run()" & vbCrLf & "        Trace.WriteLine(""Run"")" & vbCrLf).Replace("As Integer" & vbCrLf & "        Return", "As Integer" & vbCrLf & "        Trace.WriteLine(""Total"")" & vbCrLf & "        Return"), m_oIde.ActiveText)

        Assert.Equal({"Remove Iterative Code"}, Run("oCbrCustomCode", "CustomCodeRemove", Choose))
        ' Remove must give back the text exactly as it was before the insert.
        Assert.Equal(sBefore, m_oIde.ActiveText)
    End Sub

    ''' <summary>The Control Panel's OK reloads what the options feed, the auto backup restarted among them.</summary>
    <Fact>
    Public Sub ControlPanelOKReloadsTheOptionsWithoutAnError()
        Start("Sample.vb", S_VB)

        ' The handler reports its errors without a box, to the error log (and the stand-in's standard error).
        Dim oErrors As New StringWriter(), oStdErr As TextWriter = Console.Error
        ' Console.Error is redirected here and restored in Finally, even if the command throws.
        Console.SetError(oErrors)
        Dim bHandled As Boolean
        Try
            ' Only the FOptions window gets OK clicked; any other window it shows is just closed
            ' by Shown.
            Shown(Sub() m_oConnect.Exec(S_PROGID & "ControlPanel", EnvDTE.vsCommandExecOption.vsCommandExecOptionDoDefault, Nothing, Nothing, bHandled),
                  Sub(f) If f.GetType().Name = "FOptions" Then CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick())
        Finally
            Console.SetError(oStdErr)
        End Try

        ' The handler's error report contains "Exception caught", so its absence means the reload
        ' ran without an error.
        Assert.DoesNotContain("Exception caught", oErrors.ToString())
    End Sub

End Class
