Imports SyvoRix.CodeSMART2008_2K3.Globals

Partial Public Class Connect

    ''' <summary>
    ''' The Visual Studio start of the engine, which OnConnection calls and StopEngine undoes: the settings
    ''' objects, the application path, the databases, the command spy, the IDE helpers, the text suggestion, the
    ''' auto save, backup and offline update, the tool windows, the command bars, the keyboard hook and the
    ''' solution events.
    ''' </summary>
    Private Partial Class CCsAddin

        Public Sub StartEngine()

            Try
                Utils.SaveRestoreClipboard(Utils.SaveRestoreClipboardOperation.Save)

                InitAppSettingsObjects()
                InitAppPath()
                InitDataObjects()
                InsurePhysicalFilesExist()
                InsureCustomDicLocationIsValid()

                g_oDbServer = New Globals.DbServer()
                g_oCA = New Globals.CodeAutomation(g_dteMain, g_oAppSettings_HKCU, g_oDbServer, g_oWorkspace)
                g_oAutoBrackets = New Various.SubsystemAutoText.AutoBrackets(g_dteMain, g_oAppSettings_HKCU)
                g_oAutoBrackets.LoadOptions()
                g_oDbServer.SetCaObject(g_oCA)
                MakeSureDatabaseHasAllLanguages(False)
                MakeSureDatabaseHasAllLanguages(True)

                m_IdeStatusBar = New SyvoRix.Utility.IdeStatusBar()
                m_IdeStatusBar.InitSimple(g_dteMain)

                g_oCmdSpy = New CyreDex.CCommandsSpy()
                g_oCmdSpy.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)

                g_WindowHandler = New SyvoRix.Utility.WindowHandler()
                g_WindowHandler.Init(g_dteMain)

                g_oCodeManagers = New CodeManagers()
                g_oXmlCommentsInserter = New XmlComments.XmlCommentsInserter(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_WindowHandler, False, g_oCmdSpy)
                g_oAutoText = New Various.SubsystemAutoText.AutoText(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
                g_oTextSuggest = New Various.SubsystemTextSuggest.TextSuggest()
                g_oTextSuggest.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oCodeWindowHook)

                g_oAutoSave = New AxCsTinyToolsNet2K3.CAutoSave()
                g_oAutoSave.Init(g_dteMain, g_oAppSettings_HKCU)
                g_oAutoSave.StartIfNecessary()
                g_oAutoBackup = New AxCsTinyToolsNet2K3.CAutoBackup()
                g_oAutoBackup.Init(g_dteMain, g_oAppSettings_HKCU)
                g_oAutoBackup.StartIfNecessary()
                g_oOfflineUpdate = New AxCsTinyToolsNet2K3.COfflineUpdate()
                g_oOfflineUpdate.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)
                g_oOfflineUpdate.StartIfNecessary()

                g_oKeybShortcuts = New Globals.KeyboardShortcuts(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
                g_oKeybShortcuts.LoadShortcuts()
                g_oToolWindows = New CToolWindowsManagement()
                g_oToolWindows.Init(g_oCmdSpy)
                InitToolWindows()
                CbrButtonInitializer.CommandbarFaceCopierEngine_Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU)
                AddCommandbars()
                CbrButtonInitializer.CommandbarFaceCopierEngine_Process()

                KeyboardHook.KeyboardHook.InstallKeyboardHook(g_oCmdSpy)

                m_evtSol = g_dteMain.Events.SolutionEvents

                ' The update check of the start (tmrSplash_Elapsed): once, a few seconds after the start, on this thread (the
                ' IDE's), where its windows show as the Check Now button's do.
                Dim oUIThread As New System.Windows.Forms.Control()
                oUIThread.CreateControl()
                tmrSplash = New System.Timers.Timer(3000) With {.AutoReset = False, .SynchronizingObject = oUIThread}
                tmrSplash.Start()

                m_IdeStatusBar.SetText("SyvoRix CodeSMART 2009 for VS.NET was successfully loaded.")

            Catch oExc As Exception
                Utils.ExceptionMessage("Exception while initializing the main CodeSMART engine.", oExc)
            Finally
                Utils.SaveRestoreClipboard(Utils.SaveRestoreClipboardOperation.Restore)
            End Try

        End Sub

        ''' <summary>
        ''' Makes the two settings objects over the branch Software\SyvoRix\CodeSMART 2009 for VS.NET of HKCU and of
        ''' HKLM, the branch that CheckIfUpdatesAreAvailable reads.
        ''' </summary>
        Private Sub InitAppSettingsObjects()
            g_oAppSettings_HKCU = NewAppSettings(SolvaRen.ESettingsRoot.HKEY_CURRENT_USER)
            g_oAppSettings_HKLM = NewAppSettings(SolvaRen.ESettingsRoot.HKEY_LOCAL_MACHINE)
        End Sub

        Private Function NewAppSettings(ByVal eRoot As SolvaRen.ESettingsRoot) As SolvaRen.CAppSettings
            Dim oSettings As New SolvaRen.CAppSettings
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
