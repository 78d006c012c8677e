' Wraps a CShowDiff control. The constructor stores the DTE and settings objects, and Init later
' creates the control and passes both to it; Shutdown releases the control.
Imports EnvDTE
Imports CyvaTor
Imports AxCsTinyToolsNet2K5


Namespace SubsystemDifferences
    Public Class Differences
        Private oDifferences As AxCsTinyToolsNet2K5.CShowDiff

        Private m_dteMain As DTE
        Private m_oAppSettings_HKCU As CAppSettings

        Public Sub New(ByVal DteObject As DTE, ByVal AppSettingsObject_HKCU As CAppSettings)
            m_dteMain = DteObject
            m_oAppSettings_HKCU = AppSettingsObject_HKCU
        End Sub

        Public Sub Init()
            oDifferences = New CShowDiff
            oDifferences.Init(m_dteMain, m_oAppSettings_HKCU)
        End Sub

        ''' <summary>
        ''' Clearing the field after shutdown means a second Shutdown, or one called without Init,
        ''' does nothing.
        ''' </summary>
        Public Sub Shutdown()
            If Not oDifferences Is Nothing Then
                oDifferences.Shutdown()
                oDifferences = Nothing
            End If
        End Sub

    End Class
End Namespace
