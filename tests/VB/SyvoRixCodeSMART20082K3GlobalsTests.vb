Imports System.IO
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports VisualStudioStandIn
Imports Xunit

''' <summary>
''' Part 017 (SyvoRix.CodeSMART2008_2K3.Globals, the VS 2003 edition's base): the code databases made from their
''' templates and opened through CodeAutomation and DbServer (and the dialog for a missing one), the commands, bars,
''' buttons and shortcuts that the command bar helpers make on the stand-in IDE, their images copied by the face
''' copier, the result pane menu, the member estimate, form positions and the smart combo box. The add-in's settings
''' are a dictionary ("Section\Key" to value).
''' </summary>
Public Class SyvoRixCodeSMART20082K3GlobalsTests
    Implements IDisposable

    ''' <summary>
    ''' Commands the add-in registers are named with this ID, a dot and the short name, for example
    ''' "AxtCs2008_2K3.Connect.CodeExplorer".
    ''' </summary>
    Private Const PROG_ID As String = "AxtCs2008_2K3.Connect"

    ''' <summary>
    ''' Runs once for the class, before any test here creates COM objects.
    ''' </summary>
    Shared Sub New()
        ComStandIns.ComStandIns.Register()
    End Sub

    ''' <summary>
    ''' Each call yields a fresh, empty folder, so databases and IDE files of one test never meet
    ''' those of another.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "cs2k3glob_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Return sDir
    End Function

    ''' <summary>
    ''' The dictionary is wrapped, not copied, so the test can read back what the code under test
    ''' saved and can change values between calls.
    ''' </summary>
    Private Shared Function NewSettings(ByVal dValues As Dictionary(Of String, Object)) As SolvaRen.CAppSettings
        Return New DictionarySettings(dValues)
    End Function

    ''' <summary>The add-in's settings object, over a dictionary.</summary>
    Private NotInheritable Class DictionarySettings
        Implements SolvaRen.CAppSettings

        Private ReadOnly m_dValues As Dictionary(Of String, Object)

        Public Sub New(ByVal dValues As Dictionary(Of String, Object))
            m_dValues = dValues
        End Sub

        Public Property RootKey As SolvaRen.ESettingsRoot Implements SolvaRen._CAppSettings.RootKey
        Public Property MainBranch As String Implements SolvaRen._CAppSettings.MainBranch
        Public Property CompanyName As String Implements SolvaRen._CAppSettings.CompanyName
        Public Property AppName As String Implements SolvaRen._CAppSettings.AppName

        Public ReadOnly Property LastApiError As Integer Implements SolvaRen._CAppSettings.LastApiError
            Get
                Return 0
            End Get
        End Property

        Public Sub Init(ByRef CompanyName As String, ByRef AppName As String) Implements SolvaRen._CAppSettings.Init
        End Sub

        ''' <summary>
        ''' Keys are joined as "Section\Key": Section "Databases" with Key "PersonalDbPath" looks up
        ''' "Databases\PersonalDbPath". A missing key returns the caller's default.
        ''' </summary>
        Public Function GetSetting(ByRef Section As String, ByRef Key As String, Optional ByRef [Default] As Object = Nothing) As Object Implements SolvaRen._CAppSettings.GetSetting
            Return If(m_dValues.ContainsKey(Section & "\" & Key), m_dValues(Section & "\" & Key), [Default])
        End Function

        ''' <summary>
        ''' Adds the key or overwrites its value, so a later GetSetting sees the newest save.
        ''' </summary>
        Public Sub SaveSetting(ByRef Section As String, ByRef Key As String, ByRef Setting As Object) Implements SolvaRen._CAppSettings.SaveSetting
            m_dValues(Section & "\" & Key) = Setting
        End Sub
    End Class

    ''' <summary>
    ''' DbServer and CodeAutomation refer to each other. The server is made first, handed to
    ''' CodeAutomation's constructor, and then given that object back through SetCaObject.
    ''' </summary>
    Private Shared Function NewDbServer(ByVal dValues As Dictionary(Of String, Object)) As DbServer
        Dim oServer As New DbServer()
        oServer.SetCaObject(New CodeAutomation(Nothing, NewSettings(dValues), oServer, New DAO.DBEngine().CreateWorkspace("CodeSMART", "Admin", "")))
        Return oServer
    End Function

    ''' <summary>
    ''' Reads the Languages table as a read-only snapshot ordered by LangID, so the list order is
    ''' the order of the language IDs.
    ''' </summary>
    Private Shared Function Names(ByVal dbX As DAO.Database) As List(Of String)
        Dim lNames As New List(Of String)
        Dim rs As DAO.Recordset = DAOWrapper.OpenRecordset(dbX, "SELECT Name FROM Languages ORDER BY LangID", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        While Not rs.EOF
            lNames.Add(CStr(rs.Fields("Name").Value))
            rs.MoveNext()
        End While
        rs.Close()
        Return lNames
    End Function

    ''' <summary>
    ''' Runs the action on the first modal form of type T shown (not a window an earlier test left open), on that
    ''' form's own thread. A thread timer looks for it, so
    ''' the search doesn't rest on which thread's message loop shows the form.
    ''' </summary>
    Private Shared ReadOnly s_oTimers As New List(Of System.Threading.Timer)

    ''' <summary>A closer whose window never showed stops with its test: later tests' windows are theirs.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Callbacks whose form never appeared are disposed here. Ones that fired already disposed
        ' themselves, and disposing again does no harm. The lock guards the shared list, which
        ' WhenShown adds to.
        SyncLock s_oTimers
            s_oTimers.ForEach(Sub(t) t.Dispose())
            s_oTimers.Clear()
        End SyncLock
    End Sub

    ''' <summary>
    ''' A thread-pool timer checks every 200 ms, after a first 200 ms wait, for an open form of type
    ''' T that is modal, has a handle, is visible and passes fIs. It acts on the first match only.
    ''' </summary>
    Private Shared Sub WhenShown(Of T As Form)(ByVal oAct As Action(Of T), Optional ByVal fIs As Func(Of Form, Boolean) = Nothing)
        ' Declared before the lambda so the callback can dispose its own timer.
        Dim oTimer As System.Threading.Timer = Nothing
        Dim bDone As Boolean = False
        oTimer = New System.Threading.Timer(Sub(state)
                                                ' Timer callbacks can overlap when one runs long.
                                                ' The lock together with bDone makes sure that only
                                                ' one callback ever queues the action.
                                                SyncLock oAct
                                                    If bDone Then Return
                                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                                        If TypeOf f Is T AndAlso f.Modal AndAlso f.IsHandleCreated AndAlso f.Visible AndAlso (fIs Is Nothing OrElse fIs(f)) Then
                                                            bDone = True
                                                            oTimer.Dispose()
                                                            ' BeginInvoke runs the action on the thread that
                                                            ' owns the form and returns at once, so the timer
                                                            ' thread never blocks inside the modal loop.
                                                            f.BeginInvoke(Sub() oAct(CType(f, T)))
                                                            Exit For
                                                        End If
                                                    Next
                                                End SyncLock
                                            End Sub, Nothing, 200, 200)
        ' Registered so that Dispose can stop it if the form never shows.
        SyncLock s_oTimers
            s_oTimers.Add(oTimer)
        End SyncLock
    End Sub

    <Fact>
    Public Sub DatabasesMadeFromTheirTemplatesOpenThroughTheDbServerAndGainVisualCpp()
        ' The database templates are looked for in the folder of the assembly that holds Utils.
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        ' The trailing backslash matters because file names are appended to the folder by plain
        ' concatenation, as sOffline & "Personal.mdb" in a later test shows.
        Dim sDir As String = NewFolder() & "\"
        ' With an empty templates folder nothing can be copied, and False is returned.
        Assert.False(Utils.CreateDatabaseFromDtd(False, "", sDir))
        ' False makes Personal.mdb and True makes Team.mdb, as the offline test's checks on
        ' gDbCode.Name and gDbTeam.Name confirm.
        Assert.True(Utils.CreateDatabaseFromDtd(False, sTemplates, sDir))
        Assert.True(Utils.CreateDatabaseFromDtd(True, sTemplates, sDir))
        Dim dValues As New Dictionary(Of String, Object) From {{"Databases\PersonalDbPath", sDir}, {"Databases\TeamDbPath", sDir}}

        Dim oServer As DbServer = NewDbServer(dValues)
        ' Opens both databases from the folders stored under Databases\PersonalDbPath and
        ' Databases\TeamDbPath.
        Assert.True(oServer.InsureDbOpened())

        Assert.Equal({"Visual Basic", "Visual C#", "Visual C++"}, Names(oServer.gDbCode))
        Assert.Equal({"Visual Basic", "Visual C#", "Visual C++"}, Names(oServer.gDbTeam))
        ' Opening keeps the stored personal path and records 0 for offline mode, against 1 when
        ' the offline copy is used.
        Assert.Equal(sDir, dValues("Databases\PersonalDbPath"))
        Assert.Equal(0, dValues("Databases\Offline\PersIsInOfflineMode"))
        oServer.Release()
    End Sub

    <Fact>
    Public Sub ADatabaseWhoseFolderCantBeMadeIsReportedAndNotCreated()
        ' A file named "Data" sits where a folder is needed, so "Data\Db\" cannot be created below
        ' it.
        Dim sFile As String = Path.Combine(NewFolder(), "Data")
        File.WriteAllText(sFile, "")
        Dim sCaption As String = ""
        ' Any form qualifies here, and the first modal one to appear is the error message box.
        WhenShown(Of Form)(Sub(f)
                               sCaption = f.Text
                               f.Close()
                           End Sub)

        Assert.False(Utils.CreateDatabaseFromDtd(False, Path.GetDirectoryName(GetType(Utils).Assembly.Location), sFile & "\Db\"))
        Assert.Equal("CodeSMART", sCaption)
    End Sub

    <Fact>
    Public Sub AMissingPersonalDatabaseIsTakenFromTheOfflineCopyWithoutLosingItsPath()
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        Dim sOnline As String = NewFolder() & "\"
        Dim sOffline As String = NewFolder() & "\"
        Assert.True(Utils.CreateDatabaseFromDtd(True, sTemplates, sOnline))
        Assert.True(Utils.CreateDatabaseFromDtd(False, sTemplates, sOffline))
        ' The online folder holds only Team.mdb, so the personal database is missing there. The
        ' offline folder holds only Personal.mdb.
        Dim dValues As New Dictionary(Of String, Object) From {{"Databases\PersonalDbPath", sOnline}, {"Databases\TeamDbPath", sOnline},
                                                               {"Databases\Offline\OfflineDBPath", sOffline}}
        Dim sShownPath As String = ""
        WhenShown(Of FCodeDbPathInit)(Sub(f)
                                          ' The dialog shows the folder where the personal
                                          ' database was looked for. The test then picks the
                                          ' offline copy and confirms.
                                          sShownPath = f.Controls.Find("lblPath", True)(0).Text
                                          CType(f.Controls.Find("rdbOffline", True)(0), RadioButton).Checked = True
                                          CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                                      End Sub)

        Dim oServer As DbServer = NewDbServer(dValues)
        Assert.True(oServer.InsureDbOpened())

        Assert.Equal(sOnline, sShownPath)
        ' The personal database comes from the offline folder, while the team database still opens
        ' from the online one.
        Assert.Equal(sOffline & "Personal.mdb", oServer.gDbCode.Name)
        Assert.Equal(sOnline & "Team.mdb", oServer.gDbTeam.Name)
        Assert.Equal(1, dValues("Databases\Offline\PersIsInOfflineMode"))
        ' Offline mode is flagged with 1, but the online path stays stored so that it can be used
        ' again later.
        Assert.Equal(sOnline, dValues("Databases\PersonalDbPath"))
        oServer.Release()
    End Sub

    <Fact>
    Public Sub ADatabaseThatCantBeReadIsReportedAndLeftClosed()
        Dim sDir As String = NewFolder() & "\"
        ' The file exists, so no dialog for a missing database appears, but DAO cannot open it.
        File.WriteAllText(sDir & "Personal.mdb", "not a database")
        Dim dValues As New Dictionary(Of String, Object) From {{"Databases\PersonalDbPath", sDir}}
        Dim sCaption As String = ""
        WhenShown(Of Form)(Sub(f)
                               sCaption = f.Text
                               f.Close()
                           End Sub)

        Dim oServer As DbServer = NewDbServer(dValues)
        Assert.False(oServer.InsureDbOpened())

        ' The error is shown in a message box and written to the error log.
        Assert.Equal("CodeSMART", sCaption)
        ' The log lives in the folder that CSuppGlobal reports, and the text names the full path
        ' of the file that failed.
        Assert.Contains("Exception while opening the personal database '" & sDir & "Personal.mdb'",
                        File.ReadAllText(New SolvaRen.CSuppGlobal().MyCsDocsFolder & "Errors.log"))
        ' The team database isn't tried after the personal one failed.
        Assert.False(dValues.ContainsKey("Databases\TeamDbPath"))
    End Sub

    <Fact>
    Public Sub CommandAndItsButtonAreMadeOnTheAddinsOwnBar()
        ' Each IDE here opens on an empty new folder, so only what the test adds shows up in its
        ' command and bar lists.
        Dim oIde As StandInIde = StandInIde.Open(NewFolder())
        Dim dte As EnvDTE.DTE = CType(oIde.Dte, EnvDTE.DTE)
        Dim addin As EnvDTE.AddIn = oIde.AddAddIn(PROG_ID, Nothing)
        Dim dValues As New Dictionary(Of String, Object)
        ' The face copier is initialised before images are requested and processed afterwards.
        ' Process is the call that sets each button's Face.
        CbrButtonInitializer.CommandbarFaceCopierEngine_Init(dte, addin, NewSettings(dValues))

        Dim cmd As EnvDTE.Command = CmbUtils.AddCommand(dte, addin, CodeSMARTCommands.CodeExplorer, "Code &Explorer", "Code Explorer", EResImage.eciCodeExplorer)
        ' GetCommandbar creates the bar when it is missing. The later Assert.Same shows that a
        ' second call returns that same bar instead of making a new one.
        Dim bar As Microsoft.VisualStudio.CommandBars.CommandBar = CmbUtils.GetCommandbar(dte, CMB_TBR_NAVIGATION_IDE_TOOLS)
        Dim btn = CmbUtils.AddButton(dte, addin, bar, CodeSMARTCommands.CodeExplorer, "Code &Explorer", "Code Explorer", EResImage.eciCodeExplorer)
        ' The popup is added with the caption "&Find" but is found again by "Find", so the lookup
        ' ignores the access-key ampersand.
        Dim popup = CmbUtils.AddPopupMenu(dte, bar, "&Find")
        CbrButtonInitializer.CommandbarFaceCopierEngine_Process()

        Assert.Equal({PROG_ID & ".CodeExplorer"}, oIde.CommandNames)
        Assert.Contains(CMB_TBR_NAVIGATION_IDE_TOOLS, oIde.CommandBarNames)
        Assert.Same(CmbUtils.GetCommandbar(dte, CMB_TBR_NAVIGATION_IDE_TOOLS), bar)
        Assert.Equal({"Code &Explorer", "&Find"}, oIde.Controls(CMB_TBR_NAVIGATION_IDE_TOOLS).Select(Function(c) c.Caption))
        Assert.Equal(CInt(EResImage.eciCodeExplorer), oIde.Controls(CMB_TBR_NAVIGATION_IDE_TOOLS).First().Face)
        Assert.Same(popup, CmbUtils.GetPopupMenu(bar, "Find"))
        ' A button leads back to its command, and GetCommandNameFromControl gives the name without
        ' the add-in prefix.
        Assert.Same(cmd, CmbUtils.GetCommandFromControl(dte, addin, btn))
        Assert.Equal("CodeExplorer", CmbUtils.GetCommandNameFromControl(dte, addin, btn))

        ' A second button of the same caption, or one for a command never made, is not added.
        Assert.Null(CmbUtils.AddButton(dte, addin, bar, CodeSMARTCommands.CodeExplorer, "Code &Explorer", "Code Explorer", EResImage.eciNone))
        Assert.Null(CmbUtils.AddButton(dte, addin, bar, CodeSMARTCommands.FindReferences, "Find References", "", EResImage.eciNone))
        ' The bar holds only the first button and the popup.
        Assert.Equal(2, bar.Controls.Count)
    End Sub

    <Fact>
    Public Sub ButtonGetsItsImageFromATemporaryCommandAndHandsOutItsClicks()
        Dim oIde As StandInIde = StandInIde.Open(NewFolder())
        Dim dte As EnvDTE.DTE = CType(oIde.Dte, EnvDTE.DTE)
        Dim addin As EnvDTE.AddIn = oIde.AddAddIn(PROG_ID, Nothing)
        Dim dValues As New Dictionary(Of String, Object)
        CbrButtonInitializer.CommandbarFaceCopierEngine_Init(dte, addin, NewSettings(dValues))
        Dim bar As Microsoft.VisualStudio.CommandBars.CommandBar = CmbUtils.GetCommandbar(dte, CMB_TBR_CODE_EDIT_TOOLS)

        Dim btn As Microsoft.VisualStudio.CommandBars.CommandBarButton = Nothing
        Dim events As EnvDTE.CommandBarEvents = Nothing
        ' btn and events are filled in through ByRef. The True before Tag sets BeginGroup, which
        ' is checked below.
        CbrButtonInitializer.InitCommandBarButtonEx(dte, addin, bar, btn, events, "Bookmarks", "Find bookmarks", EResImage.eciFindBookmarks,
                                                   Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIcon, True, Tag:="Bmk")
        Dim iClicks As Integer = 0
        ' btn.Execute raises this Click once, so iClicks ends at 1. This proves that the click
        ' events reach the handler given back through the ByRef events.
        AddHandler events.Click, Sub(ByVal c As Object, ByRef bHandled As Boolean, ByRef bCancel As Boolean) iClicks += 1
        CbrButtonInitializer.CommandbarFaceCopierEngine_Process()
        btn.Execute()

        Dim oButton As CommandBarControl = oIde.Controls(CMB_TBR_CODE_EDIT_TOOLS).Single()
        Assert.Equal({"Bookmarks", "Find bookmarks", "Bmk"}, {oButton.Caption, oButton.TooltipText, oButton.Tag})
        Assert.True(oButton.BeginGroup)
        Assert.Equal(CInt(EResImage.eciFindBookmarks), oButton.Face)
        Assert.Equal(1, iClicks)
        ' The temporary command and the hidden toolbar are gone, and the clipboard lock is free again.
        Assert.Empty(oIde.CommandNames)
        Assert.DoesNotContain("Fake - by CodeSMART", oIde.CommandBarNames)
        ' CL goes back to 0 once the lock is released. CLSleep is written as 5 by the same run.
        Assert.Equal(0, dValues("Settings\CL"))
        Assert.Equal(5, dValues("Settings\CLSleep"))
    End Sub

    <Fact>
    Public Sub ACustomCommandIsBoundToItsDefaultShortcut()
        ' Names that no other test makes: the command cache of CbrButtonInitializer lives for the process, as in the IDE.
        Dim oIde As StandInIde = StandInIde.Open(NewFolder())
        Dim dte As EnvDTE.DTE = CType(oIde.Dte, EnvDTE.DTE)
        Dim addin As EnvDTE.AddIn = oIde.AddAddIn(PROG_ID, Nothing)

        ' AddCustomCommand returns the shortcut it bound. An empty shortcut string gives "" and
        ' leaves the command with no bindings.
        Assert.Equal("Ctrl+Shift+K", CbrButtonInitializer.AddCustomCommand(dte, addin, "SampleBoundCommand", "Sample Bound Command", "", 0, "Ctrl+Shift+K"))
        Assert.Equal("", CbrButtonInitializer.AddCustomCommand(dte, addin, "SampleUnboundCommand", "Sample Unbound Command", "", 0, ""))

        ' Bindings are stored with the "Global::" scope prefix.
        Assert.Equal({"Global::Ctrl+Shift+K"}, CType(dte.Commands.Item(PROG_ID & ".SampleBoundCommand", -1).Bindings, Object()))
        Assert.Empty(CType(dte.Commands.Item(PROG_ID & ".SampleUnboundCommand", -1).Bindings, Object()))
    End Sub

    <Fact>
    Public Sub EstimateCountsEachFunctionAndPropertyAccessorOfACodeFile()
        Dim sFile As String = Path.Combine(NewFolder(), "Sample.vb")
        File.WriteAllLines(sFile, {"Namespace N", "Public Class C", "Private m_i As Integer", "Public Sub A()", "End Sub",
                                   "Public Property P() As Integer", "Get", "Return m_i", "End Get", "Set(ByVal v As Integer)", "End Set", "End Property",
                                   "Public ReadOnly Property Q() As Integer", "Get", "Return 1", "End Get", "End Property", "End Class",
                                   "Public Structure S", "Public Function F() As Integer", "Return 0", "End Function", "End Structure", "End Namespace",
                                   "Module M", "Sub G()", "End Sub", "End Module"})
        ' The IDE is opened on the single file, so FindProjectItem can reach that file through the
        ' solution.
        Dim oIde As StandInIde = StandInIde.Open(sFile)

        ' A, P's two accessors, Q's getter, F and G; the field counts nothing.
        Assert.Equal(6, New Estimate().EstimateMembers(oIde.Dte.Solution.FindProjectItem(sFile)))
    End Sub

    <Fact>
    Public Sub AToolWindowComesBackWhereItWasSavedUntilOneSavedOffTheScreenCentresThemAll()
        Dim dValues As New Dictionary(Of String, Object)
        Dim oRestore As New FormRestore(NewSettings(dValues), Nothing)
        Dim oMax As Size = SystemInformation.PrimaryMonitorMaximizedWindowSize
        ' A sizable tool window, saved with both its place and its size.
        Using fSaved As New Form With {.Name = "FTool", .FormBorderStyle = FormBorderStyle.SizableToolWindow, .Bounds = New Rectangle(30, 40, 300, 200)}
            oRestore.SavePosition(fSaved)
        End Using
        Using fDialog As New Form With {.Name = "FDialog", .Bounds = New Rectangle(50, 60, 300, 200)}
            oRestore.SavePosition(fDialog)
        End Using

        Using fTool As New Form With {.Name = "FTool", .FormBorderStyle = FormBorderStyle.SizableToolWindow, .Size = New Size(100, 100)}
            oRestore.GetPosition(fTool)
            Assert.Equal(New Rectangle(30, 40, 300, 200), fTool.Bounds)
        End Using
        ' Other forms keep their designed size; one never saved is centred in the maximized window.
        Using fDialog As New Form With {.Name = "FDialog", .Size = New Size(150, 100)}
            oRestore.GetPosition(fDialog)
            ' Only the saved place is applied: the dialog lands at (50, 60) but keeps its 150×100
            ' design size instead of the saved 300×200.
            Assert.Equal(New Rectangle(50, 60, 150, 100), fDialog.Bounds)
        End Using
        Using fNew As New Form With {.Name = "FNew", .Size = New Size(150, 100)}
            oRestore.GetPosition(fNew)
            ' Centring uses integer halves of the free space. With a maximized size of 1000×800, a
            ' 150×100 form lands at (425, 350).
            Assert.Equal(New Point((oMax.Width - 150) \ 2, (oMax.Height - 100) \ 2), fNew.Location)
        End Using

        ' A window saved beyond the screen is centred, and from then on every window is.
        dValues(oRestore.KeyName & "\FTool\Left") = -20000
        Using fTool As New Form With {.Name = "FTool", .FormBorderStyle = FormBorderStyle.SizableToolWindow}
            oRestore.GetPosition(fTool)
            Assert.Equal(New Point((oMax.Width - 300) \ 2, (oMax.Height - 200) \ 2), fTool.Location)
        End Using
        ' AlwaysCenter is saved as 1, which is why the dialog below is centred despite its own
        ' saved place.
        Assert.Equal(1, dValues("Settings\AlwaysCenter"))
        Using fDialog As New Form With {.Name = "FDialog", .Size = New Size(150, 100)}
            oRestore.GetPosition(fDialog)
            Assert.Equal(New Point((oMax.Width - 150) \ 2, (oMax.Height - 100) \ 2), fDialog.Location)
        End Using
    End Sub

    <Fact>
    Public Sub CommandsGetTheShortcutsStoredInTheSettings()
        Dim oIde As StandInIde = StandInIde.Open(NewFolder())
        Dim dte As EnvDTE.DTE = CType(oIde.Dte, EnvDTE.DTE)
        Dim addin As EnvDTE.AddIn = oIde.AddAddIn(PROG_ID, Nothing)
        ' Find and Replace changed by the user to Ctrl+Alt+F6; Find locally to a key that can't be shown.
        Dim dValues As New Dictionary(Of String, Object) From {{"Keyboard Shortcuts\S2", &H75 + &H6 * 256}, {"Keyboard Shortcuts\S12", &HBA + &H2 * 256}}
        Dim oKeys As New KeyboardShortcuts(dte, addin, NewSettings(dValues))
        oKeys.LoadShortcuts()
        ' KBObject is shared state, so it is cleared in Finally. Otherwise later tests would see
        ' this test's shortcut object.
        CmbUtils.KBObject = oKeys
        Try
            CmbUtils.AddCommand(dte, addin, CodeSMARTCommands.CodeExplorer, "Code &Explorer", "", EResImage.eciCodeExplorer,
                                oKeys.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CodeExplorer))
            CmbUtils.AddCommand(dte, addin, CodeSMARTCommands.FindAndReplace, "Find and Replace", "", EResImage.eciNone,
                                oKeys.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.FindAndReplace))
        Finally
            CmbUtils.KBObject = Nothing
        End Try

        ' CodeExplorer has no stored value, so it keeps its default of Ctrl+Q.
        Assert.Equal({"Global::Ctrl+Q"}, CType(dte.Commands.Item(PROG_ID & ".CodeExplorer", -1).Bindings, Object()))
        Assert.Equal({"Global::Ctrl+Alt+F6"}, CType(dte.Commands.Item(PROG_ID & ".FindAndReplace", -1).Bindings, Object()))
        Assert.Equal("Ctrl+Shift+9", oKeys.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.CopyBuffer9))
        ' Key &H51 with modifier 2 matches Ctrl+Q, which gives CodeExplorer.
        Assert.Equal(KeyboardShortcuts.CommandsWithShortcuts.CodeExplorer, oKeys.IsCsKeyboardShortcut(CShort(&H51), CShort(2)))
        ' The key that can't be shown gives no shortcut, and from then on it names no command.
        Assert.Equal(KeyboardShortcuts.CommandsWithShortcuts.FindLocally, oKeys.IsCsKeyboardShortcut(CShort(&HBA), CShort(2)))
        ' This call is what drops the key that cannot be shown. The lookup before it still finds
        ' FindLocally, and the one after it finds nothing.
        Assert.Equal("", oKeys.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.FindLocally))
        Assert.Equal(KeyboardShortcuts.CommandsWithShortcuts.None, oKeys.IsCsKeyboardShortcut(CShort(&HBA), CShort(2)))
        Assert.Equal("", oKeys.GetShortcutString(KeyboardShortcuts.CommandsWithShortcuts.None))
    End Sub

    <Fact>
    Public Sub ResultPaneMenuShowsThePanesOwnCommandsAndEnablesThemByItsRows()
        Dim oIde As StandInIde = StandInIde.Open(NewFolder())
        Dim dte As EnvDTE.DTE = CType(oIde.Dte, EnvDTE.DTE)
        Dim addin As EnvDTE.AddIn = oIde.AddAddIn(PROG_ID, Nothing)
        Dim bar As Microsoft.VisualStudio.CommandBars.CommandBar = CmbUtils.GetCommandbar(dte, CMB_MENU_RESULT_PANE)
        For Each sName As String In {CodeSMARTCommands.FindReferencesPane, CodeSMARTCommands.FindReplace1Pane, CodeSMARTCommands.ResultPane_Clear,
                                     CodeSMARTCommands.ResultPane_BrowseInCode, CodeSMARTCommands.ResultPane_GroupByField, CodeSMARTCommands.ResultPane_OpenAll}
            CmbUtils.AddCommand(dte, addin, sName, sName, "", EResImage.eciNone)
            CmbUtils.AddButton(dte, addin, bar, sName, sName, "", EResImage.eciNone)
        Next
        ' The controls are taken before the calls, so the same objects are read afterwards for
        ' Visible and Enabled.
        Dim aButtons As CommandBarControl() = oIde.Controls(CMB_MENU_RESULT_PANE).ToArray()

        ' Shows the Find References pane's own command, hides the Find and Replace one, and also
        ' hides Open All.
        ResultPanes.SetNewButtonsVisibility(dte, addin, CodeSMARTCommands.FindReferencesPane)
        ResultPanes.ShowPopup(dte, addin, 0, True, False, 3, False, True, "Column2")

        Assert.Equal({True, False, True, True, True, False}, aButtons.Select(Function(c) c.Visible))
        Assert.Equal({True, True, True, False, True, True}, aButtons.Select(Function(c) c.Enabled))
        ' The Group By button gets its caption from this call, and GroupByFieldTag keeps the field
        ' name passed in.
        Assert.Equal("&Group By This Field", aButtons(4).Caption)
        Assert.Equal("Column2", ResultPanes.GroupByFieldTag)
        Assert.Equal(1, oIde.CommandBars.Item(CMB_MENU_RESULT_PANE).PopupsShown)

        ' In the Find and Replace pane, on an empty grid hit outside any field, with a row selected.
        ResultPanes.SetNewButtonsVisibility(dte, addin, CodeSMARTCommands.FindReplace1Pane)
        ResultPanes.ShowPopup(dte, addin, 0, True, False, 0, True, True, "")
        Assert.Equal({False, True, True, True, True, False}, aButtons.Select(Function(c) c.Visible))
        ' On the empty grid, Clear, Group By and Open All are disabled, while Browse In Code stays
        ' enabled.
        Assert.Equal({True, True, False, True, False, False}, aButtons.Select(Function(c) c.Enabled))
    End Sub

    ''' <summary>
    ''' OnKeyDown is protected, so a subclass is needed to raise it. Type sends the key before the
    ''' text changes, as a real keystroke would.
    ''' </summary>
    Private Class TypedComboBox
        Inherits ComboBox
        Public Sub Type(ByVal sText As String, ByVal eKey As Keys)
            OnKeyDown(New KeyEventArgs(eKey))
            Text = sText
        End Sub
    End Class

    <Fact>
    Public Sub SmartComboBoxKeepsItsLatestEntriesInTheSettingsAndCompletesWhatIsTyped()
        ' The empty Hist1 entry is skipped on load, so only two items reach the box.
        Dim dValues As New Dictionary(Of String, Object) From {{"Inherits\Hist0", "System.Exception"}, {"Inherits\Hist1", ""}, {"Inherits\Hist2", "ApplicationException"}}
        Using oBox As New TypedComboBox()
            Dim oSmart As New SmartComboBox(oBox, True, True, NewSettings(dValues), "Inherits", 4)
            oSmart.Load()
            Assert.Equal({"System.Exception", "ApplicationException"}, oBox.Items.Cast(Of String)())

            oBox.Type("system.exception", Keys.S)
            oSmart.AddCurrentItem()
            ' The typed text matches System.Exception without regard to case. One entry is kept,
            ' written "System.Exception" and moved behind ApplicationException, and the unused two
            ' of the four slots are saved as "".
            oSmart.Save()
            Assert.Equal({"ApplicationException", "System.Exception", "", ""},
                         {dValues("Inherits\Hist0"), dValues("Inherits\Hist1"), dValues("Inherits\Hist2"), dValues("Inherits\Hist3")})

            ' Typing completes to the first entry that starts so; after Back nothing is completed.
            oBox.Type("App", Keys.P)
            Assert.Equal("ApplicationException", oBox.Text)
            oBox.Type("Sys", Keys.Back)
            Assert.Equal("Sys", oBox.Text)
        End Using
        ' A box built without a settings object cannot save and throws SmartComboBoxException.
        Assert.Throws(Of SmartComboBox.SmartComboBoxException)(Sub() Call New SmartComboBox(New ComboBox(), False, True).Save())
    End Sub

    <Fact>
    Public Sub SmartComboBoxKeepsItsNewestEntriesWhenMoreThanItsCountAreAdded()
        Dim dValues As New Dictionary(Of String, Object)
        Using oBox As New ComboBox()
            Dim oSmart As New SmartComboBox(oBox, True, False, NewSettings(dValues), "Inherits", 2)
            ' Three entries go into room for two, so the oldest one, A, is dropped when saving.
            For Each sItem As String In {"A", "B", "C"}
                oBox.Text = sItem
                oSmart.AddCurrentItem()
            Next
            oSmart.Save()
        End Using
        Using oBox As New ComboBox()
            Call New SmartComboBox(oBox, True, False, NewSettings(dValues), "Inherits", 2).Load()
            Assert.Equal({"B", "C"}, oBox.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub AMissingPersonalDatabaseIsCreatedFromItsTemplateInTheFolderChosen()
        Dim sDir As String = NewFolder()
        Dim dValues As New Dictionary(Of String, Object) From {{"Databases\PersonalDbPath", sDir & "\"}, {"Databases\TeamDbPath", sDir & "\"},
                                                               {"Settings\AppPath", Path.GetDirectoryName(GetType(Utils).Assembly.Location)}}
        ' Only Team.mdb is made, so the personal database is the one found missing.
        Assert.True(Utils.CreateDatabaseFromDtd(True, CStr(dValues("Settings\AppPath")), sDir))
        Dim sTitle As String = ""
        ' The folder dialog (Windows Forms' own) starts in the folder where the database was looked for.
        WhenShown(Of Form)(Sub(f)
                               ' The title is gathered by joining the text of every child control
                               ' with "|", so the Contains check finds it wherever the dialog puts
                               ' it.
                               sTitle = String.Join("|", f.Controls.Cast(Of Control)().Select(Function(c) c.Text))
                               CType(f.AcceptButton, Button).PerformClick()
                           End Sub, Function(f) f.GetType().Assembly Is GetType(Form).Assembly)
        WhenShown(Of FCodeDbPathInit)(Sub(f)
                                          CType(f.Controls.Find("rdbCreate", True)(0), RadioButton).Checked = True
                                          CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                                      End Sub)

        Dim oServer As DbServer = NewDbServer(dValues)
        Assert.True(oServer.InsureDbOpened())

        Assert.Contains("CodeSMART - Select the location of the new Personal.mdb file", sTitle)
        Assert.Equal({"Visual Basic", "Visual C#", "Visual C++"}, Names(oServer.gDbCode))
        ' The new database is created in the folder chosen, and the stored path remains that
        ' folder.
        Assert.Equal(sDir & "\", dValues("Databases\PersonalDbPath"))
        oServer.Release()
    End Sub

    <Fact>
    Public Sub AnotherInstancesClipboardLockIsWaitedForAndNeverTakenAway()
        Dim oIde As StandInIde = StandInIde.Open(NewFolder())
        Dim dte As EnvDTE.DTE = CType(oIde.Dte, EnvDTE.DTE)
        Dim addin As EnvDTE.AddIn = oIde.AddAddIn(PROG_ID, Nothing)
        ' CL holds another instance's lock value and CLActive claims that the holder is alive, so
        ' this run may not take the clipboard.
        Dim dValues As New Dictionary(Of String, Object) From {{"Settings\CL", 12345}, {"Settings\CLActive", "Yes"}}
        CbrButtonInitializer.CommandbarFaceCopierEngine_Init(dte, addin, NewSettings(dValues))
        Dim bar As Microsoft.VisualStudio.CommandBars.CommandBar = CmbUtils.GetCommandbar(dte, CMB_TBR_CODE_EDIT_TOOLS)
        Dim btn As Microsoft.VisualStudio.CommandBars.CommandBarButton = Nothing
        Dim events As EnvDTE.CommandBarEvents = Nothing
        CbrButtonInitializer.InitCommandBarButtonEx(dte, addin, bar, btn, events, "Bookmarks", "", EResImage.eciFindBookmarks,
                                                   Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIcon, False)

        CbrButtonInitializer.CommandbarFaceCopierEngine_Process()
        ' Ends the face copying that is still waiting for the lock.
        CbrButtonInitializer.CommandbarFaceCopierEngine_ForceFullStop()

        Assert.StartsWith("Clipboard locked", oIde.Dte.StatusBar.Text)
        ' No image could be copied, so the button keeps no face, and the temporary command is
        ' still removed.
        Assert.Null(oIde.Controls(CMB_TBR_CODE_EDIT_TOOLS).Single().Face)
        Assert.Empty(oIde.CommandNames)
        ' The holder's heartbeat is asked for again; its lock stays.
        Assert.Equal("?", dValues("Settings\CLActive"))
        Assert.Equal(12345, dValues("Settings\CL"))
    End Sub

End Class
