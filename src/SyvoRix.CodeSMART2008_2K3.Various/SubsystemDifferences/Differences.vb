' Manages the lifetime of a CShowDiff instance for the add-in. The constructor only stores the IDE
' and user settings objects. Init creates the CShowDiff and initialises it with those objects, and
' Shutdown shuts it down and drops the reference.
Imports AxCsTinyToolsNet2K3
Imports SolvaRen
Imports EnvDTE

Imports SyvoRix.CodeSMART2008_2K3.Globals

Namespace SubsystemDifferences
Public Class Differences

    '===============================================================================
    '	Class:	Differences
    '===============================================================================

    Private oDifferences As CShowDiff
    Private m_dteMain As DTE
    Private m_oAppSettings_HKCU As CAppSettings

    Public Sub New(ByVal DteObject As DTE, _
                   ByVal AppSettingsObject_HKCU As CAppSettings)

        m_dteMain = DteObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU


    End Sub

    '===============================================================================
    Public Sub Init()

        oDifferences = New CShowDiff
        oDifferences.Init(m_dteMain, m_oAppSettings_HKCU)

    End Sub

    '===============================================================================
    Public Sub Shutdown()

        ' The Nothing check makes Shutdown do nothing when Init was never called or Shutdown
        ' already ran.
        If oDifferences IsNot Nothing Then
            oDifferences.Shutdown()
            oDifferences = Nothing
        End If

    End Sub

End Class
End Namespace
