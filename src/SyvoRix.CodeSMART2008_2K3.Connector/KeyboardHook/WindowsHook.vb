' Keeps Solution Explorer's selection in step with window activation. StartEngine reads two flags
' and hooks a window handler, and each activation event then picks a sync mode from those flags.
' StopEngine releases the handler, and ChangeAutoSyncSetting rereads the user setting without
' restarting.
Namespace KeyboardHook

    Friend Class WindowsHook
        Private WithEvents m_oWindowHandler As GalbeVex2K3.CWindowHandler

        Private m_bAutoSyncPI As Boolean
        Private m_bTrackActiveItem As Boolean

        Public Sub New()
        End Sub

        Public Sub StartEngine()
            m_bAutoSyncPI = g_oAppSettings_HKCU.GetSetting("Solution Explorer", "AutosyncPI", 1)
            ' Only on version "7.10" is the IDE's own track-active-item registry value read, with
            ' a default of 1. Any other version assumes tracking is on.
            If g_dteMain.DTE.Version.Equals("7.10") = True Then
                Dim CSReg As SolvaRen.CRegistry = New SolvaRen.CRegistryClass
                CSReg.Init(SolvaRen.ERegRoot.eRegRoot_HKeyCurrentUser)
                m_bTrackActiveItem = CSReg.GetValue("Software\Microsoft\VisualStudio\7.1\General\", "TrackSelCtxInSlnExp", 1)
                CSReg = Nothing
            Else
                m_bTrackActiveItem = True
            End If
            m_oWindowHandler = New GalbeVex2K3.CWindowHandlerClass
            m_oWindowHandler.Init(g_dteMain)
        End Sub

        Public Sub StopEngine()
            Try
                ' Shutdown errors are ignored, so StopEngine also works when StartEngine never
                ' ran.
                m_oWindowHandler.Shutdown()
            Catch
            End Try
            m_oWindowHandler = Nothing
        End Sub

        Private Sub m_oWindowHandler_WindowActivated(ByVal GotFocus As EnvDTE.Window, ByVal LostFocus As EnvDTE.Window) Handles m_oWindowHandler.WindowActivated
            Try
                ' When tracking is on, a forced sync runs and the user setting is ignored.
                ' Otherwise a sync runs with the focused window only if autosync and SyncSelection
                ' are both set. Errors are swallowed so window switching is never interrupted.
                If m_bTrackActiveItem = False AndAlso m_bAutoSyncPI = True AndAlso g_oSolExp.SyncSelection = True Then
                    g_oSolExp.SyncronizeWithCodeWindow(GotFocus)
                ElseIf m_bTrackActiveItem = True Then
                    g_oSolExp.ForceSyncSelection()
                End If
            Catch
            End Try
        End Sub

        Public Sub ChangeAutoSyncSetting()
            m_bAutoSyncPI = g_oAppSettings_HKCU.GetSetting("Solution Explorer", "AutosyncPI", 1)
        End Sub

    End Class

End Namespace
