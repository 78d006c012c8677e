Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility

''' <summary>
''' The Visual Studio start of the engine, which OnConnection calls and StopEngine undoes: the settings
''' objects, the application path, the databases, the IDE helpers, the code engine, the auto save, backup and offline update timers, the tool windows, the command bars, the
''' keyboard hook and the solution, window, debugger and command events.
''' </summary>
Partial Friend Class CsAddin

    Public Sub StartEngine()

        Try

            Globals.Utils.SaveRestoreClipboard(Globals.Utils.SaveRestoreClipboardOperation.Save)

            _InitAppSettingsObjects()
            _InitAppPath()
            _InitDataObjects()
            _InsurePhysicalDatabaseFilesExist()
            _InsureCustomDicLocationIsValid()

            g_oDbServer = New DbServer()
            g_oCA = New CodeAutomation(g_dteMain, g_oAppSettings_HKCU, g_oDbServer, g_oWorkspace)
            g_oDbServer.SetCaObject(g_oCA)
            _MakeSureDatabaseHasAllLanguages(False)
            _MakeSureDatabaseHasAllLanguages(True)

            m_IdeStatusBar = New IdeStatusBar()
            m_IdeStatusBar.InitSimple(g_dteMain)

            VtenGoodies.EnvDteToVsip.Instance.Init(g_dteMain, g_oAppSettings_HKCU)
            m_oOutputBuildPaneEnhancer = New VtenGoodies.OutputBuildPaneEnhancer(g_dteMain)

            g_WindowHandler = New WindowHandler()
            g_WindowHandler.Init(g_dteMain)
            m_oWindowEvents = New EvveTia.CWindowHandlerClass()
            m_oWindowEvents.Init(g_dteMain)

            g_oCodeEngine = New DraraRen.CCodeEngine()
            g_oCodeEngine.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, Nothing)

            g_oCodeManagers = New CodeManagers()
            g_oXmlCommentsInserter = New XmlComments.XmlCommentsInserter(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler, False)
            g_oAutoText = New Various.SubsystemAutoText.AutoText(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_oCodeEngine)
            g_oAutoBrackets = New Various.SubsystemAutoText.AutoBrackets(g_dteMain, g_oAppSettings_HKCU)
            g_oAutoBrackets.LoadOptions()
            g_oAutoSave = New AxCsTinyToolsNet10.CAutoSave()
            g_oAutoBackup = New AxCsTinyToolsNet10.CAutoBackup()
            g_oOfflineUpdate = New AxCsTinyToolsNet10.COfflineUpdate()
            g_oOfflineUpdate.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)
            Timers_StartIfNecessary(SkipAutoBackup:=False)

            g_oToolWindows = New CToolWindowsManagement()
            g_oToolWindows.Init()
            _InitToolWindows()
            _InitializeExistingCommandbars()

            KeyboardHook.KeyboardHook.InstallKeyboardHook()

            m_evtSol = g_dteMain.Events.SolutionEvents
            m_oCmdEvents = g_dteMain.Events.CommandEvents("{00000000-0000-0000-0000-000000000000}", 0)
            m_oDebuggerEvents = g_dteMain.Events.DebuggerEvents

            ' The update check of the start (tmrSplash_Elapsed): once, a few seconds after the start, on this thread (the
            ' IDE's), where its windows show as the Check Now button's do.
            Dim oUIThread As New System.Windows.Forms.Control()
            oUIThread.CreateControl()
            tmrSplash = New System.Timers.Timer(3000) With {.AutoReset = False, .SynchronizingObject = oUIThread}
            tmrSplash.Start()

            m_IdeStatusBar.SetText("CodeSMART successfully loaded.")

        Catch oEx As Exception

            Globals.Utils.ExceptionMessage("Exception while initializing the main CodeSMART engine.", oEx)

        Finally

            Globals.Utils.SaveRestoreClipboard(Globals.Utils.SaveRestoreClipboardOperation.Restore)

        End Try

    End Sub

    ''' <summary>
    ''' Makes the two settings objects over the branch Software\SyvoRix\CodeSMART 10 of HKCU and of HKLM.
    ''' </summary>
    Private Sub _InitAppSettingsObjects()
        g_oAppSettings_HKCU = _NewAppSettings(DraraRen.ESettingsRoot.eSettingsRoot_HKeyCurrentUser)
        g_oAppSettings_HKLM = _NewAppSettings(DraraRen.ESettingsRoot.eSettingsRoot_HKeyLocalMachine)
    End Sub

    Private Function _NewAppSettings(ByVal eRoot As DraraRen.ESettingsRoot) As DraraRen.CAppSettings
        Dim oSettings As DraraRen.CAppSettings = New DraraRen.CAppSettingsClass()
        oSettings.RootKey = eRoot
        oSettings.MainBranch = "Software"
        oSettings.CompanyName = "SyvoRix"
        oSettings.AppName = "CodeSMART 10"
        Return oSettings
    End Function

    ''' <summary>
    ''' Notes the Visual Studio that ran the UI setup (its version and registry root) under Settings.
    ''' </summary>
    Private Sub _SaveDTEInfoInRegistry()
        g_oAppSettings_HKCU.SaveSetting("Settings", "DTEVersion", g_dteMain.Version)
        g_oAppSettings_HKCU.SaveSetting("Settings", "DTERegistryRoot", g_dteMain.RegistryRoot)
    End Sub

End Class
