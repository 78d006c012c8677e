Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Options
Imports Xunit

''' <summary>
''' Part 057 (SyvoRix.CodeSMART2008_2K5.Options): the Options dialog of the VS 2005/2008 edition as its Control Panel
''' command (022) opens it, on the stand-in IDE, with the settings kept by the support library's stand-in
''' (stubs/SuppLibrary2K5) in Mono's registry.
''' </summary>
Public Class SyvoRixCodeSMART20082K5OptionsTests
    Implements IDisposable

    ''' <summary>
    ''' A unique name for each test instance. It names both the temp folder and the registry branch
    ''' under Software\SyvoRix, so tests never read each other's options.
    ''' </summary>
    Private ReadOnly m_sAppName As String = "CodeSMART 2K5 Options Tests " & Guid.NewGuid().ToString("N")
    Private ReadOnly m_sFolder As String = Path.Combine(Path.GetTempPath(), m_sAppName)
    ''' <summary>
    ''' Both settings objects are initialised with the same names and are passed as the HKCU and
    ''' HKLM arguments, so they read and write the same keys.
    ''' </summary>
    Private ReadOnly m_oHKCU As CyvaTor.CAppSettings
    Private ReadOnly m_oHKLM As CyvaTor.CAppSettings
    ''' <summary>
    ''' One workspace serves every RunOptions call and the CodeAutomation made in DatabasesIn.
    ''' </summary>
    Private ReadOnly m_oWorkspace As DAO.Workspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "Admin", "")

    Public Sub New()
        ComStandIns.ComStandIns.Register()
        Directory.CreateDirectory(m_sFolder)
        m_oHKCU = NewSettings()
        m_oHKLM = NewSettings()
        ' AppPath, with a trailing backslash, points the add-in at the temp folder. The
        ' dictionaries and the update file that tests write go there.
        m_oHKCU.SaveSetting("Settings", "AppPath", m_sFolder & "\")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The add-in drops its dialogs undisposed; a finalizer that disposed one later would lay out a form gone by then.
        s_lShown.ForEach(Sub(f) f.Dispose())
        s_lShown.Clear()
        ' Passing False means no exception when the branch is missing.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\SyvoRix\" & m_sAppName, False)
        Directory.Delete(m_sFolder, True)
    End Sub

    Private Function NewSettings() As CyvaTor.CAppSettings
        Dim oSettings As New CyvaTor.CAppSettings
        oSettings.Init("SyvoRix", m_sAppName)
        Return oSettings
    End Function

    ''' <summary>
    ''' Runs the Options command's steps (Init, the evaluation setting, GetOptions); once the dialog shows, Act
    ''' works on it.
    ''' </summary>
    Private Function RunOptions(ByVal Act As Action(Of Form), Optional ByVal oOptions As COptions = Nothing, Optional ByVal oDbServer As DbServer = Nothing) As Boolean
        ' Each call opens a new IDE on the folder, so a second RunOptions in a test starts from
        ' the settings saved so far.
        Dim oIde = VisualStudioStandIn.StandInIde.Open(m_sFolder)
        If oOptions Is Nothing Then oOptions = New COptions
        If oDbServer Is Nothing Then oDbServer = New DbServer
        ' Init comes first; the saved setting and GetOptions both come after it, in the command's
        ' order.
        oOptions.Init(CType(oIde.Dte, EnvDTE.DTE), Nothing, m_oHKCU, m_oHKLM, oDbServer, m_oWorkspace)
        ' The LastApiError of the HKLM settings is saved under Settings\LastOutputPanePos, as the
        ' command does between Init and GetOptions.
        m_oHKCU.SaveSetting("Settings", "LastOutputPanePos", m_oHKLM.LastApiError)
        ' The watcher has to be armed before GetOptions, because GetOptions does not return until
        ' the dialog's modal loop ends. The tick runs inside that loop.
        WhenShown("FOptions", Act)
        ' The result is True after OK and False after Cancel, as the tests assert.
        Return oOptions.GetOptions()
    End Function

    ''' <summary>
    ''' Once a window of that class shows (in the modal loop of the dialog that opens it), Act works on it; a
    ''' window that Act leaves open is closed, so the modal loop always ends.
    ''' </summary>
    Private Shared ReadOnly s_lShown As New List(Of Form)

    Private Shared Sub WhenShown(ByVal sClass As String, ByVal Act As Action(Of Form))
        ' Each call starts a timer of its own. A call made from inside Act arms a second watcher
        ' for a dialog that the next click opens, while the outer dialog is still up.
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    ' Only a visible modal form whose type name matches exactly is
                                    ' taken. "Form" therefore matches a dialog of the base Form
                                    ' type only.
                                    Dim oForm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = sClass AndAlso f.Modal AndAlso f.Visible)
                                    If oForm Is Nothing Then Return
                                    ' The timer is disposed on the first match, so Act runs once
                                    ' even if the form stays open across later ticks.
                                    oTimer.Dispose()
                                    ' The form is kept so that Dispose can free it after the test.
                                    s_lShown.Add(oForm)
                                    Try
                                        Act(oForm)
                                    Finally
                                        ' A form that Act leaves open is closed so its modal loop
                                        ' ends. Forms that OK or Cancel already closed are
                                        ' skipped.
                                        If oForm.Visible Then oForm.Close()
                                    End Try
                                End Sub
        oTimer.Start()
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal oParent As Control, ByVal sName As String) As T
        ' Single throws when no control or more than one carries the name, so a missing control
        ' fails the test at once.
        Return CType(oParent.Controls.Find(sName, True).Single(), T)
    End Function

    ''' <summary>Selects the pane in the categories tree, as a click on it does.</summary>
    Private Shared Sub ShowPane(ByVal oForm As Form, ByVal sTag As String)
        Dim tv = Find(Of TreeView)(oForm, "tv")
        ' Only the top nodes and their direct children are searched. Single fails when the Tag
        ' matches no node or several.
        tv.SelectedNode = tv.Nodes.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(n.Nodes.Cast(Of TreeNode))).Single(Function(n) CStr(n.Tag) = sTag)
    End Sub

    Private Shared Function VisiblePane(ByVal oForm As Form) As String
        ' This returns the name of the only visible child of pnlControls, lower-cased. These
        ' instance names end in "1", for example ctlpane_tips_delay1 for the tree tag
        ' ctlPane_Tips_Delay.
        Return Find(Of Panel)(oForm, "pnlControls").Controls.Cast(Of Control).Single(Function(c) c.Visible).Name.ToLower()
    End Function

    <Fact>
    Public Sub AChangedOptionIsSavedOnOK()
        Dim bOK = RunOptions(Sub(f)
                                 ShowPane(f, "ctlPane_Tips_Delay")
                                 Find(Of TextBox)(f, "txtDelay").Text = "400"
                                 Find(Of Button)(f, "cmdOK").PerformClick()
                             End Sub)

        Assert.True(bOK)
        ' The delay is read back from the PropertyTips key, which OK wrote.
        Assert.Equal("400", m_oHKCU.GetSetting("PropertyTips", "Delay", ""))
    End Sub

    <Fact>
    Public Sub TheDialogOpensOnTheLicencePaneThenOnTheLastPaneShownAndCancelSavesNoOption()
        Dim sShown As String = ""
        Dim sEvaluation As String = ""
        Dim bOK = RunOptions(Sub(f)
                                 sShown = VisiblePane(f)
                                 sEvaluation = Find(Of Label)(f, "lblEvaluationVersion").Text
                                 ShowPane(f, "ctlPane_Tips_Delay")
                                 Find(Of TextBox)(f, "txtDelay").Text = "400"
                                 Find(Of Button)(f, "cmdCancel").PerformClick()
                             End Sub)

        Assert.False(bOK)
        ' On first opening, the dialog shows the about pane.
        Assert.Equal("ctlpane_about_ld1", sShown)
        ' The evaluation check stays in force: no licence stands behind these settings.
        Assert.Equal("EVALUATION VERSION - EXPIRED", sEvaluation)
        ' The "none" default comes back, so Cancel wrote no delay.
        Assert.Equal("none", m_oHKCU.GetSetting("PropertyTips", "Delay", "none"))

        ' The second run opens on the pane shown last, the delay pane, even though that run ended
        ' with Cancel.
        RunOptions(Sub(f) sShown = VisiblePane(f))
        Assert.Equal("ctlpane_tips_delay1", sShown)
    End Sub

    <Fact>
    Public Sub ADelayOutOfItsRangeIsNotSaved()
        Dim bOK = RunOptions(Sub(f)
                                 ' The delay of 5000 is out of range, while the auto-close value
                                 ' of 30 is in range.
                                 Find(Of TextBox)(f, "txtDelay").Text = "5000"
                                 Find(Of TextBox)(f, "txtAutoClose").Text = "30"
                                 Find(Of Button)(f, "cmdOK").PerformClick()
                             End Sub)

        ' OK still returns True, and only the valid value is saved.
        Assert.True(bOK)
        Assert.Equal("none", m_oHKCU.GetSetting("PropertyTips", "Delay", "none"))
        Assert.Equal("30", m_oHKCU.GetSetting("PropertyTips", "CloseInterval", "none"))
    End Sub

    <Fact>
    Public Sub AlphabeticalSortingIsRefusedInTheEvaluationVersion()
        Dim sWarning As String = ""
        Dim bChecked As Boolean = True
        RunOptions(Sub(f)
                       ShowPane(f, "ctlPane_SolutionExplorer_Sorting")
                       ' The watcher is armed before the radio button is checked, because checking
                       ' it raises the warning box at once.
                       WhenShown("MessageBoxForm", Sub(d) sWarning = CStr(d.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(d)))
                       Find(Of RadioButton)(f, "radSortAlpha").Checked = True
                       ' The check is read back after the warning, and the refusal has already
                       ' cleared it.
                       bChecked = Find(Of RadioButton)(f, "radSortAlpha").Checked
                       Find(Of Button)(f, "cmdOK").PerformClick()
                   End Sub)

        Assert.EndsWith("Advanced node sorting is not available in the evaluation version.", sWarning)
        Assert.False(bChecked)
        ' The default of 1 means a 0 read back was actually written as 0.
        Assert.Equal(0, CInt(m_oHKCU.GetSetting("Solution Explorer", "SortCENodes", 1)))
    End Sub

    <Fact>
    Public Sub TheSpellingPaneOffersTheDictionariesInTheFolderAndSavesTheChosenOne()
        ' The files are empty; only their names are offered as languages.
        File.WriteAllText(Path.Combine(m_sFolder, "spellus.lex"), "")
        File.WriteAllText(Path.Combine(m_sFolder, "spellger.lex"), "")
        Dim aLanguages As String() = Nothing
        RunOptions(Sub(f)
                       ShowPane(f, "ctlPane_SP_Languages")
                       Dim cmbLang = Find(Of ComboBox)(f, "cmbLang")
                       ' The combo's last item is left out, so only the entries made from the
                       ' folder's files are compared.
                       aLanguages = cmbLang.Items.Cast(Of Object).Select(Function(o) CStr(o)).Take(cmbLang.Items.Count - 1).ToArray()
                       cmbLang.SelectedItem = "German"
                       Find(Of Button)(f, "cmdOK").PerformClick()
                   End Sub)

        Assert.Equal({"English (U.S.)", "German"}, aLanguages)
        ' The chosen language is saved as its dictionary's file name.
        Assert.Equal("spellger.lex", m_oHKCU.GetSetting("Spelling", "MainDicFile", ""))
    End Sub

    <Fact>
    Public Sub TheAddInIsToldOfAnAutosyncChangeOnlyWhenOKSavesAnotherValue()
        Dim oOptions As New COptions
        ' The same COptions object serves both runs. OK without a change leaves the flag False,
        ' and only the second run's change sets it.
        RunOptions(Sub(f) Find(Of Button)(f, "cmdOK").PerformClick(), oOptions)
        Assert.False(oOptions.AutoSyncChanged)

        RunOptions(Sub(f)
                       ShowPane(f, "ctlPane_SolutionExplorer_Behavior")
                       Find(Of CheckBox)(f, "chkAutosyncCurrent").Checked = False
                       Find(Of Button)(f, "cmdOK").PerformClick()
                   End Sub, oOptions)

        Assert.True(oOptions.AutoSyncChanged)
        ' The default of 1 means the 0 read back was saved by OK.
        Assert.Equal(0, CInt(m_oHKCU.GetSetting("Solution Explorer", "AutosyncPI", 1)))
    End Sub

    <Fact>
    Public Sub TheCodeAnalyzerPaneAsksTheAddInForItsOptions()
        Dim oOptions As New COptions
        Dim iCodeAnalyzer As Integer
        ' The handler counts how many times the event is raised.
        AddHandler oOptions.ShowCAOprions, Sub() iCodeAnalyzer += 1
        RunOptions(Sub(f)
                       ShowPane(f, "ctlPane_CA_Settings")
                       ' The button is looked up inside the pane control, so the pane's own
                       ' btnCustomize is the one clicked.
                       Find(Of Button)(Find(Of Control)(f, "ctlPane_CA_Settings1"), "btnCustomize").PerformClick()
                   End Sub, oOptions)

        Assert.Equal(1, iCodeAnalyzer)
    End Sub

    <Fact>
    Public Sub CheckNowShowsTheNewerBuildOnTheUpdateServer()
        Const sBranch As String = "Software\SyvoRix\CodeSMART 2009 for VS.NET"
        ' This writes the update file into the folder that the server below is given.
        File.WriteAllText(Path.Combine(m_sFolder, "CS2009Net.upd"), "Version=6.4|Date=2026-12-01|WhatsNew=|Trial=|NewProduct=<None>|NewWhatsNew=|NewTrial=")
        Try
            ' The server is disposed by Using once the dialog has closed.
            Using oServer As New WebUpdateServer.UpdateServer(m_sFolder)
                ' The proxy settings of the Web Update pane lead to the update server on this machine.
                Using oProxy = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(sBranch & "\VS2005\Proxy")
                    oProxy.SetValue("ConfigurationType", 0)
                    oProxy.SetValue("Address", "http://127.0.0.1")
                    oProxy.SetValue("Port", oServer.Port.ToString())
                End Using
                Dim sShown As String = ""
                RunOptions(Sub(f)
                               ShowPane(f, "ctlPane_General_Update")
                               ' LinkLabel derives from Label, so link labels are skipped to reach
                               ' the message text.
                               WhenShown("NewVersion", Sub(d) sShown = d.Controls.OfType(Of Label).First(Function(c) Not TypeOf c Is LinkLabel).Text)
                               Find(Of Button)(f, "btnCheckNow").PerformClick()
                           End Sub)

                Assert.Equal("A new release of CodeSMART is available: build 4 (you have build 3).", sShown)
            End Using
        Finally
            ' The proxy branch is removed in Finally, even when the check fails.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(sBranch & "\VS2005", False)
        End Try
    End Sub

    <Fact>
    Public Sub TheSearchBoxShowsTheMatchingCategoriesAndOpensTheChosenPane()
        Dim aFound As String() = Nothing
        Dim sShown As String = ""
        Dim bTreeBack As Boolean
        RunOptions(Sub(f)
                       ' Typing in txtSearch fills tvwSearch with the matching categories.
                       Find(Of TextBox)(f, "txtSearch").Text = "behav"
                       Dim tvwSearch = Find(Of TreeView)(f, "tvwSearch")
                       aFound = tvwSearch.Nodes.Cast(Of TreeNode).SelectMany(Function(n) {n.Text.Trim}.Concat(n.Nodes.Cast(Of TreeNode).Select(Function(c) "  " & c.Text))).ToArray()
                       ' Nodes(1).Nodes(0) is Property Tips > Behavior, as aFound lists them, and
                       ' choosing it shows the delay pane.
                       tvwSearch.SelectedNode = tvwSearch.Nodes(1).Nodes(0)
                       sShown = VisiblePane(f)
                       ' Clearing the search hides tvwSearch and brings back the categories
                       ' selector.
                       Find(Of TextBox)(f, "txtSearch").Text = ""
                       bTreeBack = Find(Of Control)(f, "ctlOptionsSelector1").Visible AndAlso Not tvwSearch.Visible
                   End Sub)

        Assert.Equal({"Code Explorer", "  Behavior", "Property Tips", "  Behavior"}, aFound)
        Assert.Equal("ctlpane_tips_delay1", sShown)
        Assert.True(bTreeBack)
    End Sub

    ''' <summary>The personal and team databases made from their templates in the folder, where the add-in's settings name them.</summary>
    Private Function DatabasesIn(ByVal sDir As String) As DbServer
        ' The templates are taken from the folder of the assembly that holds Utils.
        Dim sTemplates As String = Path.GetDirectoryName(GetType(Utils).Assembly.Location)
        Assert.True(Utils.CreateDatabaseFromDtd(False, sTemplates, sDir))
        Assert.True(Utils.CreateDatabaseFromDtd(True, sTemplates, sDir))
        ' Both database paths point at the folder the databases were just made in.
        m_oHKCU.SaveSetting("Databases", "PersonalDbPath", sDir)
        m_oHKCU.SaveSetting("Databases", "TeamDbPath", sDir)
        Dim oServer As New DbServer()
        ' The CodeAutomation is made over the same settings, server and workspace, and SetCaObject
        ' hands it to the server.
        oServer.SetCaObject(New CodeAutomation(Nothing, m_oHKCU, oServer, m_oWorkspace))
        Return oServer
    End Function

    <Fact>
    Public Sub TheDatabasesPaneTellsWhetherEachFolderHoldsItsDatabase()
        Dim sPersonal As String = Path.Combine(m_sFolder, "Personal") & "\"
        Dim sTeam As String = Path.Combine(m_sFolder, "Team") & "\"
        ' Only the personal database is made from its template.
        Assert.True(Utils.CreateDatabaseFromDtd(False, Path.GetDirectoryName(GetType(Utils).Assembly.Location), sPersonal))
        Directory.CreateDirectory(sTeam)
        ' Team.mdb is a text file with the right name, so the pane reports a wrong format instead
        ' of a missing file.
        File.WriteAllText(sTeam & "Team.mdb", "not a database")
        m_oHKCU.SaveSetting("Databases", "PersonalDbPath", sPersonal)
        m_oHKCU.SaveSetting("Databases", "TeamDbPath", sTeam)
        Dim sPersonalStatus As String = "", sTeamStatus As String = ""
        RunOptions(Sub(f)
                       sPersonalStatus = Find(Of Label)(f, "lblPersonalDBStatus").Text
                       sTeamStatus = Find(Of Label)(f, "lblTeamDBStatus").Text
                   End Sub)

        Assert.Equal("Status: This folder contains a 'Personal.mdb' file.", sPersonalStatus)
        Assert.Equal("Status: The 'Team.mdb' file does not have the required format.", sTeamStatus)
    End Sub

    <Fact>
    Public Sub TheNamingStandardsPaneOpensTheStandardsManagerOverTheAddInsDatabases()
        ' The databases go into a Databases subfolder of the test folder.
        Dim oDbServer As DbServer = DatabasesIn(Path.Combine(m_sFolder, "Databases") & "\")
        Dim sShown As String = ""
        RunOptions(Sub(f)
                       ShowPane(f, "ctlPane_Naming_Standards")
                       WhenShown("Form", Sub(d) sShown = d.Text)
                       Find(Of Button)(f, "btnStandards").PerformClick()
                   End Sub, oDbServer:=oDbServer)
        ' The server is released only after the dialog has closed.
        oDbServer.Release()

        Assert.Equal("Naming Standards Manager", sShown)
    End Sub

    <Fact>
    Public Sub UpdateNowCopiesTheDatabasesIntoTheOfflineFolder()
        Dim oDbServer As DbServer = DatabasesIn(Path.Combine(m_sFolder, "Databases") & "\")
        Dim sOffline As String = Path.Combine(m_sFolder, "Offline")
        ' The offline folder is not made beforehand; the copies must still land there.
        m_oHKCU.SaveSetting("Databases\Offline", "OfflineDbPath", sOffline & "\")
        Dim sDone As String = ""
        RunOptions(Sub(f)
                       ShowPane(f, "ctlPane_General_Offline")
                       ' This watcher reads the caption of the message box, not its text.
                       WhenShown("MessageBoxForm", Sub(d) sDone = d.Text)
                       Find(Of Button)(f, "cmdUpdate").PerformClick()
                   End Sub, oDbServer:=oDbServer)
        oDbServer.Release()

        Assert.Equal("CodeSMART", sDone)
        Assert.True(File.Exists(Path.Combine(sOffline, "Personal.mdb")))
        Assert.True(File.Exists(Path.Combine(sOffline, "Team.mdb")))
    End Sub

    <Fact>
    Public Sub TheDebugTraceChoiceIsSavedApartFromLogging()
        RunOptions(Sub(f)
                       ShowPane(f, "ctlPane_General_ErrorReporting")
                       Find(Of CheckBox)(f, "chkLogging").Checked = False
                       Find(Of CheckBox)(f, "chkDebugTrace").Checked = True
                       Find(Of Button)(f, "cmdOK").PerformClick()
                   End Sub)

        ' A default of -1 marks a missing key. Reading back 0 and 1 shows that each checkbox was
        ' saved under its own key.
        Assert.Equal(0, CInt(m_oHKCU.GetSetting("General", "Logging", -1)))
        Assert.Equal(1, CInt(m_oHKCU.GetSetting("General", "DebugLog", -1)))
    End Sub

    <Fact>
    Public Sub TheHistoryPaneHeightIsSavedOnOK()
        RunOptions(Sub(f)
                       ShowPane(f, "ctlPane_SolutionExplorer_ResultPanes")
                       ' The txtMax box is saved as HistoryPaneHeight.
                       Find(Of TextBox)(f, "txtMax").Text = "10"
                       Find(Of Button)(f, "cmdOK").PerformClick()
                   End Sub)

        Assert.Equal(10, CInt(m_oHKCU.GetSetting("Solution Explorer", "HistoryPaneHeight", 0)))
    End Sub

    <Fact>
    Public Sub AnEmptyHistoryBoxStillLetsTheResultPanesSettingsBeSaved()
        RunOptions(Sub(f)
                       ShowPane(f, "ctlPane_SolutionExplorer_ResultPanes")
                       ' The history box is left empty and the on-edit choice is turned off.
                       Find(Of TextBox)(f, "txtMaxVisible").Text = ""
                       Find(Of CheckBox)(f, "chkOnEdit").Checked = False
                       Find(Of Button)(f, "cmdOK").PerformClick()
                   End Sub)

        ' With a default of 0, reading 20 shows a value was written for the empty box. The on-edit
        ' choice was saved as 0 beside it.
        Assert.Equal(20, CInt(m_oHKCU.GetSetting("Solution Explorer", "HistoryMaxItems", 0)))
        Assert.Equal(0, CInt(m_oHKCU.GetSetting("Solution Explorer", "AddToHistoryOnEdit", 1)))
    End Sub

    <Fact>
    Public Sub TheWorkbenchAndNodeSearchHistoryChoiceIsKept()
        Dim bSaved, bLoaded As Boolean
        RunOptions(Sub(f)
                       ShowPane(f, "ctlPane_SolutionExplorer_ResultPanes")
                       Dim chkWbNs = Find(Of CheckBox)(f, "chkWbNs")
                       ' The box is flipped from whatever state was loaded, so the test holds
                       ' whichever default the settings start with.
                       chkWbNs.Checked = Not chkWbNs.Checked
                       bSaved = chkWbNs.Checked
                       Find(Of Button)(f, "cmdOK").PerformClick()
                   End Sub)

        ' The second run reads the choice back through the settings that the first run's OK saved.
        RunOptions(Sub(f) bLoaded = Find(Of CheckBox)(f, "chkWbNs").Checked)
        Assert.Equal(bSaved, bLoaded)
    End Sub

End Class
