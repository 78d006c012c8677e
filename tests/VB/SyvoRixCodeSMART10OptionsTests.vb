Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports DraraRen
Imports SyvoRix.CodeSMART10.Options
Imports Xunit

''' <summary>
''' Part 089 (SyvoRix.CodeSMART10.Options): the Options dialog as the Options command opens it, on the stand-in
''' IDE, with the settings kept by the settings component's stand-in (stubs/DraraRen) in Mono's registry.
''' </summary>
Public Class SyvoRixCodeSMART10OptionsTests
    Implements IDisposable

    ''' <summary>
    ''' The GUID gives each test instance its own registry branch and temp folder, and Dispose
    ''' removes both.
    ''' </summary>
    Private ReadOnly m_sAppName As String = "CodeSMART 10 Options Tests " & Guid.NewGuid().ToString("N")
    Private ReadOnly m_sFolder As String = Path.Combine(Path.GetTempPath(), m_sAppName)
    ''' <summary>
    ''' Settings for the same app name under HKCU and HKLM. RunOptions passes both to COptions.Init.
    ''' </summary>
    Private ReadOnly m_oHKCU As CAppSettings
    Private ReadOnly m_oHKLM As CAppSettings

    ''' <summary>
    ''' xUnit creates one instance per test, so this setup and Dispose run around every test.
    ''' </summary>
    Public Sub New()
        ComStandIns.ComStandIns.Register()
        Directory.CreateDirectory(m_sFolder)
        m_oHKCU = NewSettings(ESettingsRoot.eSettingsRoot_HKeyCurrentUser)
        m_oHKLM = NewSettings(ESettingsRoot.eSettingsRoot_HKeyLocalMachine)
        ' What the add-in has stored by the time its Options command runs: its folder and the offline databases'.
        m_oHKCU.SaveSetting("Settings", "AppPath", m_sFolder & "\")
        ' Both paths point at the test's temp folder and are stored with a trailing backslash.
        m_oHKCU.SaveSetting("Databases\Offline", "OfflineDbPath", m_sFolder & "\")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' False keeps the call from throwing when no key was written. Directory.Delete with True
        ' also removes the databases and update files that tests created in the folder.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\SyvoRix\" & m_sAppName, False)
        Directory.Delete(m_sFolder, True)
    End Sub

    Private Function NewSettings(ByVal eRoot As ESettingsRoot) As CAppSettings
        Dim oSettings As CAppSettings = New CAppSettingsClass()
        oSettings.RootKey = eRoot
        oSettings.MainBranch = "Software"
        oSettings.CompanyName = "SyvoRix"
        oSettings.AppName = m_sAppName
        Return oSettings
    End Function

    ''' <summary>
    ''' Runs the Options command's steps (Init, the evaluation setting, GetOptions); once the dialog shows, Act
    ''' works on it.
    ''' </summary>
    Private Function RunOptions(ByVal Act As Action(Of Form), Optional ByVal oDbServer As SyvoRix.CodeSMART10.Globals.DbServer = Nothing, Optional ByVal oWorkspace As DAO.Workspace = Nothing, Optional ByVal oOptions As COptions = Nothing) As Boolean
        ' Each call opens a new IDE, so a test that calls RunOptions twice works with two.
        Dim oIde = VisualStudioStandIn.StandInIde.Open(m_sFolder)
        ' A test may pass its own COptions so it can hook events such as ShowCAOptions before the
        ' dialog runs.
        If oOptions Is Nothing Then oOptions = New COptions
        oOptions.Init(oIde.Dte, Nothing, m_oHKCU, m_oHKLM, oDbServer, oWorkspace)
        m_oHKCU.SaveSetting("Settings", "LastOutputPanePos", m_oHKLM.LastApiError)
        ' The timer must be armed before GetOptions, because GetOptions blocks in the dialog's
        ' modal loop until the dialog closes.
        WhenShown("FOptions", Act)
        ' Returns True after OK and False after Cancel, as the tests assert.
        Return oOptions.GetOptions()
    End Function

    ''' <summary>
    ''' Once a window of that class shows (in the modal loop of the dialog that opens it), Act works on it; a
    ''' window that Act leaves open is closed, so the modal loop always ends.
    ''' </summary>
    Private Shared Sub WhenShown(ByVal sClass As String, ByVal Act As Action(Of Form))
        ' A Windows Forms timer ticks on the UI thread, so it fires inside the modal loop and may
        ' touch the form directly. It checks every 50 ms.
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    ' Matches on the form's type name and only once the form is
                                    ' visible, so a form that has been created but not yet shown
                                    ' is skipped.
                                    Dim oForm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = sClass AndAlso f.Visible)
                                    If oForm Is Nothing Then Return
                                    ' Disposed before Act runs, so a nested modal dialog opened by
                                    ' Act cannot make this handler fire again and act a second
                                    ' time.
                                    oTimer.Dispose()
                                    Try
                                        Act(oForm)
                                    Finally
                                        ' Closing in Finally ends the loop even when Act throws. A
                                        ' window that Act already closed, for example through OK
                                        ' or Cancel, is left alone.
                                        If oForm.Visible Then oForm.Close()
                                    End Try
                                End Sub
        oTimer.Start()
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal oForm As Form, ByVal sName As String) As T
        ' Searches all nested controls. Single throws when the name is missing or appears twice.
        Return CType(oForm.Controls.Find(sName, True).Single(), T)
    End Function

    <Fact>
    Public Sub AChangedOptionIsSavedOnOK()
        Dim bOK = RunOptions(Sub(f)
                                 ' The delay box lives on the Tips Delay pane, which is shown
                                 ' through the tree as a user would show it.
                                 ShowPane(f, "ctlPane_Tips_Delay")
                                 Find(Of TextBox)(f, "txtDelay").Text = "400"
                                 Find(Of Button)(f, "cmdOK").PerformClick()
                             End Sub)

        Assert.True(bOK)
        Assert.Equal("400", m_oHKCU.GetSetting("PropertyTips", "Delay", ""))
    End Sub

    <Fact>
    Public Sub CheckNowShowsTheNewerBuildOnTheUpdateServer()
        ' Update file placed in the folder that the update server is given. Its fields are
        ' separated by |.
        File.WriteAllText(Path.Combine(m_sFolder, "CS12.upd"), "Version=10.2|Date=2026-12-01|WhatsNew=|Trial=|NewProduct=<None>|NewWhatsNew=|NewTrial=")
        Using oServer As New WebUpdateServer.UpdateServer(m_sFolder)
            ' The proxy settings of the Web Update pane lead to the update server on this machine.
            m_oHKCU.SaveSetting("VS2013\Proxy", "ConfigurationType", 0)
            m_oHKCU.SaveSetting("VS2013\Proxy", "Address", "http://127.0.0.1")
            m_oHKCU.SaveSetting("VS2013\Proxy", "Port", oServer.Port.ToString())
            Dim sShown As String = ""
            RunOptions(Sub(f)
                           ShowPane(f, "ctlPane_General_Update")
                           ' Armed inside Act because the NewVersion dialog opens in a nested
                           ' modal loop started by the click. Its first label holds the message.
                           WhenShown("NewVersion", Sub(d) sShown = d.Controls.OfType(Of Label).First().Text)
                           ' PerformClick blocks until WhenShown closes the NewVersion window
                           ' after reading its label.
                           Find(Of Button)(f, "btnCheckNow").PerformClick()
                       End Sub)

            ' After Act returns, WhenShown also closes the Options form, so RunOptions returns
            ' without OK.
            Assert.Equal("A new release of CodeSMART is available: build 2 (you have build 1).", sShown)
        End Using
    End Sub

    <Fact>
    Public Sub TheCodeAnalyzerPaneAsksTheAddInForTheCodeAnalyzerOptions()
        Dim oOptions As New COptions
        Dim iAsked As Integer
        ' Counts raises of ShowCAOptions. The pane is expected to hand the request to the add-in
        ' through this event.
        AddHandler oOptions.ShowCAOptions, Sub() iAsked += 1
        RunOptions(Sub(f)
                       ShowPane(f, "ctlPane_CA_Settings")
                       ' The button is searched inside the pane instance ctlPane_CA_Settings1; the
                       ' instance name is the pane tag with a trailing 1.
                       Find(Of Control)(f, "ctlPane_CA_Settings1").Controls.Find("btnCustomize", True).Cast(Of Button).Single().PerformClick()
                   End Sub, oOptions:=oOptions)

        ' Exactly one raise for the one click.
        Assert.Equal(1, iAsked)
    End Sub

    <Fact>
    Public Sub ADelayOutOfItsRangeIsNotSaved()
        Dim bOK = RunOptions(Sub(f)
                                 ' No ShowPane is needed, because Find searches all nested
                                 ' controls, including those on hidden panes.
                                 Find(Of TextBox)(f, "txtDelay").Text = "5000"
                                 ' 5000 is outside the Delay range while 30 is inside the
                                 ' CloseInterval range, so only one of the two values is kept.
                                 Find(Of TextBox)(f, "txtAutoClose").Text = "30"
                                 Find(Of Button)(f, "cmdOK").PerformClick()
                             End Sub)

        Assert.True(bOK)
        ' The out-of-range delay leaves no Delay value at all, and OK still returns True.
        Assert.Equal("none", m_oHKCU.GetSetting("PropertyTips", "Delay", "none"))
        Assert.Equal("30", m_oHKCU.GetSetting("PropertyTips", "CloseInterval", "none"))
    End Sub

    <Fact>
    Public Sub ThePropertyTipsListTakesTheNewNamesOfOlderEntriesAndSavesOnlyTheUncheckedOnes()
        ' Old-style list with Left and Top. The dialog is expected to rename them to Location.X
        ' and Location.Y.
        m_oHKCU.SaveSetting("PropertyTips", "Properties", "(Type);Name;Left;Top")
        RunOptions(Sub(f)
                       ShowPane(f, "ctlPane_Tips_Properties")
                       ' Item 1 is Name in the stored order.
                       Find(Of CheckedListBox)(f, "clbProperties").SetItemChecked(1, False)
                       Find(Of Button)(f, "cmdOK").PerformClick()
                   End Sub)

        ' The list is rewritten with the new names, in the same order.
        Assert.Equal("(Type);Name;Location.X;Location.Y", m_oHKCU.GetSetting("PropertyTips", "Properties", ""))
        ' An unchecked property gets a key of its own with value 0. The default of 1 would mean no
        ' key was written.
        Assert.Equal(0, CInt(m_oHKCU.GetSetting("PropertyTips", "Name", 1)))
        ' Checked entries get no key of their own.
        Assert.Equal("none", m_oHKCU.GetSetting("PropertyTips", "Location.X", "none"))
    End Sub

    <Fact>
    Public Sub TheDialogOpensOnTheLicencePaneThenOnTheLastPaneShownAndCancelSavesNoOption()
        Dim sShown As String = ""
        Dim sEvaluation As String = ""
        Dim bOK = RunOptions(Sub(f)
                                 ' Captured before any pane is chosen: on its first opening the
                                 ' dialog shows the licence pane.
                                 sShown = VisiblePane(f)
                                 sEvaluation = Find(Of Label)(f, "lblEvaluationVersion").Text
                                 ShowPane(f, "ctlPane_Tips_Delay")
                                 Find(Of TextBox)(f, "txtDelay").Text = "400"
                                 ' Cancel after editing Delay must leave the registry without a
                                 ' Delay value.
                                 Find(Of Button)(f, "cmdCancel").PerformClick()
                             End Sub)

        Assert.False(bOK)
        Assert.Equal("ctlpane_about_ld1", sShown)
        ' The evaluation check stays in force: no licence stands behind these settings.
        Assert.Equal("EVALUATION VERSION - EXPIRED", sEvaluation)
        Assert.Equal("none", m_oHKCU.GetSetting("PropertyTips", "Delay", "none"))

        ' The second opening, in a new IDE with the same settings, starts on the last pane shown,
        ' Tips Delay, even though the first run was cancelled.
        RunOptions(Sub(f) sShown = VisiblePane(f))
        Assert.Equal("ctlpane_tips_delay1", sShown)
    End Sub

    <Fact>
    Public Sub TheSearchBoxShowsTheMatchingCategoriesAndOpensTheChosenPane()
        Dim aFound As String() = Nothing
        Dim sShown As String = ""
        Dim bTreeBack As Boolean, bNoPane As Boolean
        RunOptions(Sub(f)
                       ' Setting the text runs the search, which fills tvwSearch with the
                       ' categories matching "behav".
                       Find(Of TextBox)(f, "txtSearch").Text = "behav"
                       Dim tvwSearch = Find(Of TreeView)(f, "tvwSearch")
                       ' Flattens the tree into one array: each top-level text trimmed, then its
                       ' children indented by two spaces, so the tree's shape can be compared in
                       ' one assertion.
                       aFound = tvwSearch.Nodes.Cast(Of TreeNode).SelectMany(Function(n) {n.Text.Trim}.Concat(n.Nodes.Cast(Of TreeNode).Select(Function(c) "  " & c.Text))).ToArray()
                       ' The category found first is selected: it has no pane of its own.
                       bNoPane = Not Find(Of Panel)(f, "pnlControls").Visible
                       ' Selecting the child Behavior opens its pane.
                       tvwSearch.SelectedNode = tvwSearch.Nodes(0).Nodes(0)
                       sShown = VisiblePane(f)
                       ' Clearing the search hides tvwSearch and shows the category selector
                       ' again.
                       Find(Of TextBox)(f, "txtSearch").Text = ""
                       bTreeBack = Find(Of Control)(f, "ctlOptionsSelector1").Visible AndAlso Not tvwSearch.Visible
                   End Sub)

        Assert.Equal({"Property Tips", "  Behavior"}, aFound)
        Assert.True(bNoPane)
        Assert.Equal("ctlpane_tips_delay1", sShown)
        Assert.True(bTreeBack)
    End Sub

    <Fact>
    Public Sub TheDatabasesPaneChecksEachFolderForItsDatabaseAndAddsTheMissingLanguage()
        ' The personal database is built from the templates in its own subfolder, while the team
        ' folder gets none. This gives one found status and one missing status.
        Dim sPersonal As String = Path.Combine(m_sFolder, "Personal")
        Dim sTemplates As String = Path.GetDirectoryName(GetType(SyvoRix.CodeSMART10.Globals.Utils).Assembly.Location)
        Assert.True(SyvoRix.CodeSMART10.Globals.Utils.CreateDatabaseFromDtd(False, sTemplates, sPersonal))
        m_oHKCU.SaveSetting("Databases", "PersonalDbPath", sPersonal)
        m_oHKCU.SaveSetting("Databases", "TeamDbPath", m_sFolder)
        Dim oWorkspace As DAO.Workspace = New DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "")
        Dim oDbServer As New SyvoRix.CodeSMART10.Globals.DbServer
        ' gDbCode holds the opened personal database, into which the dialog is expected to add the
        ' missing Visual C++ row with LangType 3.
        oDbServer.gDbCode = oWorkspace.OpenDatabase(Path.Combine(sPersonal, "Personal.mdb"))

        Dim sPersonalStatus As String = "", sTeamStatus As String = ""
        RunOptions(Sub(f)
                       sPersonalStatus = Find(Of Label)(f, "lblPersonalDBStatus").Text
                       sTeamStatus = Find(Of Label)(f, "lblTeamDBStatus").Text
                   End Sub, oDbServer, oWorkspace)

        Assert.Equal("Status: This folder contains a 'Personal.mdb' file.", sPersonalStatus)
        Assert.Equal("Status: This folder does not contain a 'Team.mdb' file.", sTeamStatus)
        Dim oRst = oDbServer.gDbCode.OpenRecordset("SELECT LangType FROM Languages WHERE Name = 'Visual C++'")
        Assert.Equal(3, CInt(oRst.Fields("LangType").Value))
        oRst.Close()
        ' Release runs before Dispose deletes the folder that holds Personal.mdb.
        oDbServer.Release()
    End Sub

    <Fact>
    Public Sub OKKeepsTheDebugTraceSettingApartFromLogging()
        ' Logging is on and DebugLog is off: OK must not copy the Logging value into DebugLog.
        m_oHKCU.SaveSetting("General", "Logging", 1)
        m_oHKCU.SaveSetting("General", "DebugLog", 0)
        RunOptions(Sub(f) Find(Of Button)(f, "cmdOK").PerformClick())

        Assert.Equal(0, CInt(m_oHKCU.GetSetting("General", "DebugLog", -1)))
    End Sub

    <Fact>
    Public Sub AnUpdateIntervalTooLargeForAnIntegerIsResetOnLeavingTheBox()
        Dim sInterval As String = ""
        Dim oError As Exception = Nothing
        RunOptions(Sub(f)
                       ShowPane(f, "ctlPane_General_Offline")
                       Dim txtAutoSave = Find(Of TextBox)(f, "txtAutoSave")
                       ' The box must be active so that moving focus away raises its leave check.
                       f.ActiveControl = txtAutoSave
                       ' Eleven digits exceed the Integer maximum of 2147483647.
                       txtAutoSave.Text = "99999999999"
                       Try
                           ' Moving focus runs the check. Any exception is caught so the test can
                           ' assert that none escaped.
                           f.ActiveControl = Find(Of CheckBox)(f, "chkAskFor")
                       Catch ex As Exception
                           oError = ex
                       End Try
                       sInterval = txtAutoSave.Text
                   End Sub)

        Assert.Null(oError)
        ' After the overflow the box is reset to 48 rather than clamped to the Integer maximum.
        Assert.Equal("48", sInterval)
    End Sub

    ''' <summary>Selects the pane in the categories tree, as a click on it does.</summary>
    Private Shared Sub ShowPane(ByVal oForm As Form, ByVal sTag As String)
        ' Panes are second-level nodes whose Tag names the pane. Single fails on a missing or
        ' repeated tag.
        Dim tv = Find(Of TreeView)(oForm, "tv")
        tv.SelectedNode = tv.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).Single(Function(n) CStr(n.Tag) = sTag)
    End Sub

    Private Shared Function VisiblePane(ByVal oForm As Form) As String
        ' Exactly one pane inside pnlControls is visible. Its name is lower-cased, which is why
        ' the expected names read ctlpane_...
        Return Find(Of Panel)(oForm, "pnlControls").Controls.Cast(Of Control).Single(Function(c) c.Visible).Name.ToLower()
    End Function

End Class
