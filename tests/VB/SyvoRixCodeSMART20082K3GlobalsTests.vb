Imports System.IO
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports VisualStudioStandIn
Imports Xunit

''' <summary>
''' Part 017 (SyvoRix.CodeSMART2008_2K3.Globals, the VS 2003 edition's base): the code databases made from their
''' templates and opened through CodeAutomation and DbServer, and the commands, bars and buttons that the command bar
''' helpers make on the stand-in IDE, their images copied by the face copier.
''' </summary>
Public Class SyvoRixCodeSMART20082K3GlobalsTests

    Private Const PROG_ID As String = "AxtCs2008_2K3.Connect"

    Shared Sub New()
        ComStandIns.ComStandIns.Register()
    End Sub

    Private Shared Function NewFolder() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "cs2k3glob_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Return sDir
    End Function

    ''' <summary>The add-in's HKCU settings branch: "Section\Key" to value.</summary>
    Private Shared Function NewSettings(ByVal dValues As Dictionary(Of String, Object)) As SolvaRen.CAppSettings
        Dim oSettings As New FakeCom(GetType(SolvaRen.CAppSettings))
        oSettings.Answers("GetSetting") = Function(a) If(dValues.ContainsKey(a(0) & "\" & a(1)), dValues(a(0) & "\" & a(1)), a(2))
        oSettings.Answers("SaveSetting") = Function(a)
                                               dValues(a(0) & "\" & a(1)) = a(2)
                                               Return Nothing
                                           End Function
        Return CType(oSettings.Proxy, SolvaRen.CAppSettings)
    End Function

    Private Shared Function NewDbServer(ByVal dValues As Dictionary(Of String, Object)) As DbServer
        Dim oServer As New DbServer()
        oServer.SetCaObject(New CodeAutomation(Nothing, NewSettings(dValues), oServer, New DAO.DBEngine().CreateWorkspace("CodeSMART", "Admin", "")))
        Return oServer
    End Function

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

    ''' <summary>Runs the action on the first shown form of type T, from a timer of the modal loop that shows it.</summary>
    Private Shared Sub WhenShown(Of T As Form)(ByVal oAct As Action(Of T))
        Dim oTimer As New Timer With {.Interval = 200}
        AddHandler oTimer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms
                                        If TypeOf f Is T AndAlso f.Visible Then
                                            oTimer.Stop()
                                            oAct(CType(f, T))
                                            Exit For
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
    End Sub

    <Fact>
    Public Sub DatabasesMadeFromTheirTemplatesOpenThroughTheDbServerAndGainVisualCpp()
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        Dim sDir As String = NewFolder() & "\"
        Assert.False(Utils.CreateDatabaseFromDtd(False, "", sDir))
        Assert.True(Utils.CreateDatabaseFromDtd(False, sTemplates, sDir))
        Assert.True(Utils.CreateDatabaseFromDtd(True, sTemplates, sDir))
        Dim dValues As New Dictionary(Of String, Object) From {{"Databases\PersonalDbPath", sDir}, {"Databases\TeamDbPath", sDir}}

        Dim oServer As DbServer = NewDbServer(dValues)
        Assert.True(oServer.InsureDbOpened())

        Assert.Equal({"Visual Basic", "Visual C#", "Visual C++"}, Names(oServer.gDbCode))
        Assert.Equal({"Visual Basic", "Visual C#", "Visual C++"}, Names(oServer.gDbTeam))
        Assert.Equal(sDir, dValues("Databases\PersonalDbPath"))
        Assert.Equal(0, dValues("Databases\Offline\PersIsInOfflineMode"))
        oServer.Release()
    End Sub

    <Fact>
    Public Sub AMissingPersonalDatabaseIsTakenFromTheOfflineCopyWithoutLosingItsPath()
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        Dim sOnline As String = NewFolder() & "\"
        Dim sOffline As String = NewFolder() & "\"
        Assert.True(Utils.CreateDatabaseFromDtd(True, sTemplates, sOnline))
        Assert.True(Utils.CreateDatabaseFromDtd(False, sTemplates, sOffline))
        Dim dValues As New Dictionary(Of String, Object) From {{"Databases\PersonalDbPath", sOnline}, {"Databases\TeamDbPath", sOnline},
                                                               {"Databases\Offline\OfflineDBPath", sOffline}}
        Dim sShownPath As String = ""
        WhenShown(Of FCodeDbPathInit)(Sub(f)
                                          sShownPath = f.Controls.Find("lblPath", True)(0).Text
                                          CType(f.Controls.Find("rdbOffline", True)(0), RadioButton).Checked = True
                                          CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                                      End Sub)

        Dim oServer As DbServer = NewDbServer(dValues)
        Assert.True(oServer.InsureDbOpened())

        Assert.Equal(sOnline, sShownPath)
        Assert.Equal(sOffline & "Personal.mdb", oServer.gDbCode.Name)
        Assert.Equal(sOnline & "Team.mdb", oServer.gDbTeam.Name)
        Assert.Equal(1, dValues("Databases\Offline\PersIsInOfflineMode"))
        Assert.Equal(sOnline, dValues("Databases\PersonalDbPath"))
        oServer.Release()
    End Sub

    <Fact>
    Public Sub ADatabaseThatCantBeReadIsReportedAndLeftClosed()
        Dim sDir As String = NewFolder() & "\"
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
        Assert.Contains("Exception while opening the personal database '" & sDir & "Personal.mdb'",
                        File.ReadAllText(New SolvaRen.CSuppGlobal().MyCsDocsFolder & "Errors.log"))
        ' The team database isn't tried after the personal one failed.
        Assert.False(dValues.ContainsKey("Databases\TeamDbPath"))
    End Sub

    <Fact>
    Public Sub CommandAndItsButtonAreMadeOnTheAddinsOwnBar()
        Dim oIde As StandInIde = StandInIde.Open(NewFolder())
        Dim dte As EnvDTE.DTE = CType(oIde.Dte, EnvDTE.DTE)
        Dim addin As EnvDTE.AddIn = oIde.AddAddIn(PROG_ID, Nothing)
        Dim dValues As New Dictionary(Of String, Object)
        CbrButtonInitializer.CommandbarFaceCopierEngine_Init(dte, addin, NewSettings(dValues))

        Dim cmd As EnvDTE.Command = CmbUtils.AddCommand(dte, addin, CodeSMARTCommands.CodeExplorer, "Code &Explorer", "Code Explorer", EResImage.eciCodeExplorer)
        Dim bar As Microsoft.VisualStudio.CommandBars.CommandBar = CmbUtils.GetCommandbar(dte, CMB_TBR_NAVIGATION_IDE_TOOLS)
        Dim btn = CmbUtils.AddButton(dte, addin, bar, CodeSMARTCommands.CodeExplorer, "Code &Explorer", "Code Explorer", EResImage.eciCodeExplorer)
        Dim popup = CmbUtils.AddPopupMenu(dte, bar, "&Find")
        CbrButtonInitializer.CommandbarFaceCopierEngine_Process()

        Assert.Equal({PROG_ID & ".CodeExplorer"}, oIde.CommandNames)
        Assert.Contains(CMB_TBR_NAVIGATION_IDE_TOOLS, oIde.CommandBarNames)
        Assert.Same(CmbUtils.GetCommandbar(dte, CMB_TBR_NAVIGATION_IDE_TOOLS), bar)
        Assert.Equal({"Code &Explorer", "&Find"}, oIde.Controls(CMB_TBR_NAVIGATION_IDE_TOOLS).Select(Function(c) c.Caption))
        Assert.Equal(CInt(EResImage.eciCodeExplorer), oIde.Controls(CMB_TBR_NAVIGATION_IDE_TOOLS).First().Face)
        Assert.Same(popup, CmbUtils.GetPopupMenu(bar, "Find"))
        Assert.Same(cmd, CmbUtils.GetCommandFromControl(dte, addin, btn))
        Assert.Equal("CodeExplorer", CmbUtils.GetCommandNameFromControl(dte, addin, btn))

        ' A second button of the same caption, or one for a command never made, is not added.
        Assert.Null(CmbUtils.AddButton(dte, addin, bar, CodeSMARTCommands.CodeExplorer, "Code &Explorer", "Code Explorer", EResImage.eciNone))
        Assert.Null(CmbUtils.AddButton(dte, addin, bar, CodeSMARTCommands.FindReferences, "Find References", "", EResImage.eciNone))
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
        CbrButtonInitializer.InitCommandBarButtonEx(dte, addin, bar, btn, events, "Bookmarks", "Find bookmarks", EResImage.eciFindBookmarks,
                                                   Microsoft.VisualStudio.CommandBars.MsoButtonStyle.msoButtonIcon, True, Tag:="Bmk")
        Dim iClicks As Integer = 0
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
        Assert.Equal(0, dValues("Settings\CL"))
        Assert.Equal(5, dValues("Settings\CLSleep"))
    End Sub

    <Fact>
    Public Sub ACustomCommandGetsItsDefaultShortcutOnlyWhenMade()
        Dim oIde As StandInIde = StandInIde.Open(NewFolder())
        Dim dte As EnvDTE.DTE = CType(oIde.Dte, EnvDTE.DTE)
        Dim addin As EnvDTE.AddIn = oIde.AddAddIn(PROG_ID, Nothing)

        Assert.Equal("Ctrl+Shift+K", CbrButtonInitializer.AddCustomCommand(dte, addin, "InsertBookmark", "Insert Bookmark", "", 0, "Ctrl+Shift+K"))
        Assert.Equal("", CbrButtonInitializer.AddCustomCommand(dte, addin, "FindBookmarks", "Find Bookmarks", "", 0, ""))

        Assert.Equal({"Global::Ctrl+Shift+K"}, CType(dte.Commands.Item(PROG_ID & ".InsertBookmark", -1).Bindings, Object()))
        Assert.Empty(CType(dte.Commands.Item(PROG_ID & ".FindBookmarks", -1).Bindings, Object()))
    End Sub

    <Fact>
    Public Sub EstimateCountsEachFunctionAndPropertyAccessorOfACodeFile()
        Dim sFile As String = Path.Combine(NewFolder(), "Sample.vb")
        File.WriteAllLines(sFile, {"Namespace N", "Public Class C", "Private m_i As Integer", "Public Sub A()", "End Sub",
                                   "Public Property P() As Integer", "Get", "Return m_i", "End Get", "Set(ByVal v As Integer)", "End Set", "End Property",
                                   "Public ReadOnly Property Q() As Integer", "Get", "Return 1", "End Get", "End Property", "End Class",
                                   "Public Structure S", "Public Function F() As Integer", "Return 0", "End Function", "End Structure", "End Namespace",
                                   "Module M", "Sub G()", "End Sub", "End Module"})
        Dim oIde As StandInIde = StandInIde.Open(sFile)

        ' A, P's two accessors, Q's getter, F and G; the field counts nothing.
        Assert.Equal(6, New Estimate().EstimateMembers(oIde.Dte.Solution.FindProjectItem(sFile)))
    End Sub

    <Fact>
    Public Sub AToolWindowComesBackWhereItWasSavedUntilOneSavedOffTheScreenCentresThemAll()
        Dim dValues As New Dictionary(Of String, Object)
        Dim oRestore As New FormRestore(NewSettings(dValues), Nothing)
        Dim oMax As Size = SystemInformation.PrimaryMonitorMaximizedWindowSize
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
            Assert.Equal(New Rectangle(50, 60, 150, 100), fDialog.Bounds)
        End Using
        Using fNew As New Form With {.Name = "FNew", .Size = New Size(150, 100)}
            oRestore.GetPosition(fNew)
            Assert.Equal(New Point((oMax.Width - 150) \ 2, (oMax.Height - 100) \ 2), fNew.Location)
        End Using

        ' A window saved beyond the screen is centred, and from then on every window is.
        dValues(oRestore.KeyName & "\FTool\Left") = -20000
        Using fTool As New Form With {.Name = "FTool", .FormBorderStyle = FormBorderStyle.SizableToolWindow}
            oRestore.GetPosition(fTool)
            Assert.Equal(New Point((oMax.Width - 300) \ 2, (oMax.Height - 200) \ 2), fTool.Location)
        End Using
        Assert.Equal(1, dValues("Settings\AlwaysCenter"))
        Using fDialog As New Form With {.Name = "FDialog", .Size = New Size(150, 100)}
            oRestore.GetPosition(fDialog)
            Assert.Equal(New Point((oMax.Width - 150) \ 2, (oMax.Height - 100) \ 2), fDialog.Location)
        End Using
    End Sub

End Class
