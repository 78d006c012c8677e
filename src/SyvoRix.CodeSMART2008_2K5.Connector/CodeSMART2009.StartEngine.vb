Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility

Partial Public Class Connect

    ''' <summary>
    ''' The Visual Studio start of the engine, which OnConnection calls and StopEngine undoes: the settings
    ''' objects, the application path, the databases, the IDE helpers, the code engine, the tool windows, the command bars, the
    ''' keyboard hook and the solution, window, debugger and command events.
    ''' </summary>
    Partial Private Class CCsAddin

        Public Sub StartEngine()
            Try
                Globals.Utils.SaveRestoreClipboard(Globals.Utils.SaveRestoreClipboardOperation.Save)

                InitAppSettingsObjects()
                InitAppPath()
                InitDataObjects()
                InsurePhysicalFilesExist()
                InsureCustomDicLocationIsValid()
                CheckLayoutFiles()

                g_oDbServer = New DbServer()
                g_oCA = New CodeAutomation(g_dteMain, g_oAppSettings_HKCU, g_oDbServer, g_oWorkspace)
                g_oDbServer.SetCaObject(g_oCA)
                MakeSureDatabaseHasAllLanguages(False)
                MakeSureDatabaseHasAllLanguages(True)

                m_IdeStatusBar = New IdeStatusBar()
                m_IdeStatusBar.InitSimple(g_dteMain)
                Try
                    ' Its VS shell service provider needs WPF, which Mono lacks: without it the engine starts on.
                    g_oTextDocumentAssist = New SyvoRix.CodeSMART2008_2K5.CvaServer.TextDocumentAssist(g_dteMain)
                Catch ex As Exception
                    Globals.Utils.ExceptionMessage("Exception while initializing the text document assistant.", ex, True)
                End Try
                g_oKeybShortcuts = New KeyboardShortcuts(g_oAppSettings_HKCU)
                g_oKeybShortcuts.LoadShortcuts()

                g_WindowHandler = New WindowHandler()
                g_WindowHandler.Init(g_dteMain)
                m_oWindowEvents = New PelvoRio.CWindowHandler()
                m_oWindowEvents.Init(g_dteMain)

                g_oCodeEngine = New CyvaTor.CCodeEngine()
                g_oCodeEngine.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, Nothing)

                g_oCodeManagers = New CodeManagers()
                g_oXmlCommentsInserter = New SyvoRix.CodeSMART2008_2K5.XmlComments.XmlCommentsInserter(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler, False)
                g_oAutoText = New Various.SubsystemAutoText.AutoText(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_oCodeEngine, g_oTextDocumentAssist, g_oCodeWindowHook)
                g_oTextSuggest = New Various.SubsystemTextSuggest.TextSuggest()
                g_oAutoBrackets = New Various.SubsystemAutoText.AutoBrackets(g_dteMain, g_oAppSettings_HKCU)
                g_oAutoBrackets.LoadOptions()

                g_oAutoSave = New AxCsTinyToolsNet2K5.CAutoSave()
                g_oAutoSave.Init(g_dteMain, g_oAppSettings_HKCU)
                g_oAutoSave.StartIfNecessary()
                g_oAutoBackup = New AxCsTinyToolsNet2K5.CAutoBackup()
                g_oAutoBackup.Init(g_dteMain, g_oAppSettings_HKCU)
                g_oAutoBackup.StartIfNecessary()
                g_oOfflineUpdate = New AxCsTinyToolsNet2K5.COfflineUpdate()
                g_oOfflineUpdate.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)
                g_oOfflineUpdate.StartIfNecessary()

                g_oToolWindows = New CToolWindowsManagement()
                g_oToolWindows.Init()
                InitToolWindows()
                AddCommandbars()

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

                m_IdeStatusBar.SetText("SyvoRix CodeSMART 2009 for VS.NET was successfully loaded.")
            Catch ex As Exception
                Globals.Utils.ExceptionMessage("Exception while initializing the main CodeSMART engine.", ex)
            Finally
                Globals.Utils.SaveRestoreClipboard(Globals.Utils.SaveRestoreClipboardOperation.Restore)
            End Try
        End Sub

        ''' <summary>
        ''' Makes the two settings objects over the branch Software\SyvoRix\CodeSMART 2009 for VS.NET of HKCU and HKLM.
        ''' </summary>
        Private Sub InitAppSettingsObjects()
            g_oAppSettings_HKCU = NewAppSettings(CyvaTor.ESettingsRoot.HKEY_CURRENT_USER)
            g_oAppSettings_HKLM = NewAppSettings(CType(&H80000002, CyvaTor.ESettingsRoot))
        End Sub

        Private Function NewAppSettings(ByVal eRoot As CyvaTor.ESettingsRoot) As CyvaTor.CAppSettings
            Dim oSettings As CyvaTor.CAppSettings = New CyvaTor.CAppSettingsClass()
            oSettings.RootKey = eRoot
            oSettings.MainBranch = "Software"
            oSettings.CompanyName = "SyvoRix"
            oSettings.AppName = "CodeSMART 2009 for VS.NET"
            Return oSettings
        End Function

        ''' <summary>
        ''' Notes the Visual Studio that ran the UI setup (its version and registry root) under Settings.
        ''' </summary>
        Private Sub SaveDTEInfoInRegistry()
            g_oAppSettings_HKCU.SaveSetting("Settings", "DTEVersion", g_dteMain.Version)
            g_oAppSettings_HKCU.SaveSetting("Settings", "DTERegistryRoot", g_dteMain.RegistryRoot)
        End Sub

    End Class

End Class
