' Wraps a CShowDiff instance. The constructor only stores the DTE and settings objects, Init
' creates the instance and initializes it with them, and Shutdown releases it.
Namespace SubsystemDifferences

    Public Class Differences

        Private oDifferences As AxCsTinyToolsNet10.CShowDiff

        Private m_dteMain As EnvDTE80.DTE2
        Private m_oAppSettings_HKCU As DraraRen.CAppSettings

        Public Sub New(ByVal DteObject As EnvDTE80.DTE2, ByVal AppSettingsObject_HKCU As DraraRen.CAppSettings)
            m_dteMain = DteObject
            m_oAppSettings_HKCU = AppSettingsObject_HKCU
        End Sub

        Public Sub Init()
            oDifferences = New AxCsTinyToolsNet10.CShowDiff
            oDifferences.Init(m_dteMain, m_oAppSettings_HKCU)
        End Sub

        Public Sub Shutdown()
            ' Shutdown without a prior Init, or a repeated Shutdown, does nothing.
            If Not oDifferences Is Nothing Then
                oDifferences.Shutdown()
                oDifferences = Nothing
            End If
        End Sub

    End Class

End Namespace
