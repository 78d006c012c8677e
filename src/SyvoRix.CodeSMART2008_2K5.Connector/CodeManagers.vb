Imports SyvoRix.CodeSMART2008_2K5.Connector.GlobalTypes

'-
'- CodeSMART tool managers
'-
Friend Class CodeManagers

    '- Public members
    '---------------------------------------
    '- Interface
    '---------------------------------------

    ''' <summary>
    ''' Makes sure the code library object has been created.
    ''' </summary>
    ''' <remarks></remarks>
    Sub InsureCodeLibraryCreated()
        Try
            ' And evaluates both operands, so InitCodeAutomation runs on every call even when
            ' the library already exists. Any exception is passed on to the caller, leaving
            ' g_oCodeLibrary as it was.
            If GlobalTypes.g_oCA.InitCodeAutomation(False) And g_oCodeLibrary Is Nothing Then
                GlobalTypes.g_oCodeLibrary = New Various.CodeLibrary(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Shows the code library window.
    ''' </summary>
    ''' <remarks></remarks>
    Sub ShowCodeLibraryManager()
        Dim oEnvStatusBar As CyvaTor.CEnvStatusBar = New CyvaTor.CEnvStatusBar

        oEnvStatusBar.Init(GlobalTypes.g_dteMain, 0, "")
        oEnvStatusBar.SetText("Loading the Code Library Explorer...")

        If GlobalTypes.g_oCA.InitCodeAutomation(False) Then
            InsureCodeLibraryCreated()

            '-
            '- Create the window if necessary
            '-
            If Not GlobalTypes.g_oCodeLibrary.WindowCreated Then
                ' The window is created only once per library object. Later calls just show it
                ' again.
                GlobalTypes.g_oCodeLibrary.CreateWindow()
            End If
            GlobalTypes.g_oCodeLibrary.ShowWindow()
        End If

        If Not oEnvStatusBar Is Nothing Then
            ' The status text goes back to "Ready" whether or not code automation initialised.
            oEnvStatusBar.SetText("Ready")
        End If
        oEnvStatusBar = Nothing
    End Sub

    ''' <summary>
    ''' Inserts a library text entry into the code.
    ''' </summary>
    ''' <param name="Name">Item with the specified name.</param>
    ''' <remarks></remarks>
    Sub InsertInCode(ByVal Name As String, ByVal sText As String)
        If GlobalTypes.g_oCA.InitCodeAutomation(False) Then
            InsureCodeLibraryCreated()
            GlobalTypes.g_oCodeLibrary.InsertInCode(Name, sText)
        End If
    End Sub

    ''' <summary>
    ''' Shows the AutoText manager dialog.
    ''' </summary>
    ''' <remarks></remarks>
    Sub ShowAutotextManager()
        Dim oEnvStatusBar As CyvaTor.CEnvStatusBar = New CyvaTor.CEnvStatusBar

        oEnvStatusBar.Init(GlobalTypes.g_dteMain, 0, "")
        oEnvStatusBar.SetText("Loading the AutoText Manager...")

        If GlobalTypes.g_oCA.InitCodeAutomation(False) Then
            ' The current AutoText instance is shut down and replaced before the manager
            ' opens, so the manager runs on a freshly constructed instance.
            g_oAutoText.Shutdown()
            g_oAutoText = Nothing

            g_oAutoText = New Various.SubsystemAutoText.AutoText(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_oCodeEngine, g_oTextDocumentAssist, g_oCodeWindowHook)

            GlobalTypes.g_oAutoText.ShowManager()
            ' After the manager returns, the instance that showed it is shut down and replaced
            ' by a new one built with the same arguments.
            g_oAutoText.Shutdown()
            g_oAutoText = Nothing
            g_oAutoText = New Various.SubsystemAutoText.AutoText(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_oCodeEngine, g_oTextDocumentAssist, g_oCodeWindowHook)

        End If

        oEnvStatusBar.SetText("Ready")
        oEnvStatusBar = Nothing
    End Sub

    ''' <summary>
    ''' Shows the SmartComplete manager dialog.
    ''' </summary>
    ''' <remarks></remarks>
    Sub ShowTextSuggestManager()
        Dim oEnvStatusBar As CyvaTor.CEnvStatusBar = New CyvaTor.CEnvStatusBar

        oEnvStatusBar.Init(GlobalTypes.g_dteMain, 0, "")
        oEnvStatusBar.SetText("Loading the SmartComplete Manager...")

        If GlobalTypes.g_oCA.InitCodeAutomation(False) Then
            GlobalTypes.g_oTextSuggest.Init(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, GlobalTypes.g_oDbServer.gDbCode)

            ' The status text is reset before the manager is shown, not after it returns.
            oEnvStatusBar.SetText("Ready")

            GlobalTypes.g_oTextSuggest.ShowManager()

            If g_oTextSuggest.EnableSettingChanged Then
                ' The keyboard hook is told only when the enable setting changed in the
                ' manager.
                KeyboardHook.KeyboardHook.g_oEnvKeyboardEvents.EnableSmartCompleteSettingsChanged()
            End If

            '- Reinitialize the manager
            GlobalTypes.g_oTextSuggest.Init(GlobalTypes.g_dteMain, GlobalTypes.g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, GlobalTypes.g_oDbServer.gDbCode)
        End If

        oEnvStatusBar = Nothing
    End Sub

End Class
