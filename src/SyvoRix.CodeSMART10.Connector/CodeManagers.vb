' Opens the code library and the AutoText manager through module-wide globals. Each public method
' first calls g_oCA.InitCodeAutomation and goes on only when it returns True. The code library is
' built once and kept in g_oCodeLibrary, while g_oAutoText is rebuilt around each manager session.
Imports System.Windows.Forms
Imports DraraRen
Imports AxCsTinyToolsNet10

Class CodeManagers

    Public Sub InsureCodeLibraryCreated()
        Try
            ' And does not short-circuit, so InitCodeAutomation runs even when the library already
            ' exists. An exception from a failing constructor is passed on to the caller.
            If g_oCA.InitCodeAutomation() And g_oCodeLibrary Is Nothing Then
                ' g_oCodeLibrary is declared WithEvents, so this assignment also hooks the new
                ' instance to its InsertIterativeCodeAsked handler in GlobalTypes.
                g_oCodeLibrary = New CodeSMART10.Various.CodeLibrary(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
            End If

        Catch
            Throw
        End Try
    End Sub

    Public Sub ShowCodeLibraryManager()
        Dim oStatusBar As New CEnvStatusBar
        Dim sMessage As String

        ' The status bar shows a loading message until the library window is shown, then "Ready".
        oStatusBar.Init(g_dteMain, 0, "")
        sMessage = "Loading the Code Library Explorer..."
        oStatusBar.SetText(sMessage)

        If g_oCA.InitCodeAutomation Then

            InsureCodeLibraryCreated()
            ' The window is created only once and is shown on every call.
            If Not g_oCodeLibrary.WindowCreated Then
                g_oCodeLibrary.CreateWindow()
            End If

            g_oCodeLibrary.ShowWindow()
        End If

        If Not oStatusBar Is Nothing Then
            sMessage = "Ready"
            oStatusBar.SetText(sMessage)
        End If
        oStatusBar = Nothing
    End Sub

    Public Sub InsertInCode(ByVal Name As String, ByVal [sText] As String)
        If g_oCA.InitCodeAutomation Then
            InsureCodeLibraryCreated()
            ' Depends on InsureCodeLibraryCreated having set g_oCodeLibrary, since both calls
            ' check InitCodeAutomation.
            g_oCodeLibrary.InsertInCode(Name, [sText])
        End If
    End Sub

    Public Sub ShowAutotextManager(Optional ByVal seek As Boolean = False, Optional ByVal add As Boolean = False)
        Dim sMessage As String
        Dim oStatusBar As New CEnvStatusBarClass

        oStatusBar.Init(g_dteMain, 0, "")
        sMessage = "Loading the AutoText Manager..."
        oStatusBar.SetText(sMessage)

        If g_oCA.InitCodeAutomation Then
            g_oAutoText.Shutdown()
            g_oAutoText = Nothing

            ' The manager is shown from a freshly built AutoText instance, which is shut down
            ' afterwards.
            g_oAutoText = New CodeSMART10.Various.SubsystemAutoText.AutoText(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_oCodeEngine)
            g_oAutoText.ShowManager(seek, add)
            g_oAutoText.Shutdown()
            g_oAutoText = Nothing

            ' Leaves g_oAutoText holding another newly built instance rather than the one that
            ' showed the manager.
            g_oAutoText = New CodeSMART10.Various.SubsystemAutoText.AutoText(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace, g_oCodeEngine)
        End If

        oStatusBar.SetText("Ready")
    End Sub
End Class
