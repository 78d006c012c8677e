Option Explicit On
Option Strict On

''' <summary>
''' Profile layout in which each profile's startup folder sits under
''' AppData\Roaming\Microsoft\Windows, with the same relative path as the interactive user's.
''' </summary>
Public Class ProcessWinVista
    Inherits ProcessWindowsBase

    Private Const S_MICROSOFT_WINDOWS As String = "\Microsoft\Windows\"

    Private sStartupFolderSuffix As String

    Friend Overrides Function GetStartupFolderFromProfile(ByVal ProfilePath As String) As String
        ' The part after "\Microsoft\Windows\" comes from the interactive user's own startup
        ' folder. For example, "C:\Users\A\AppData\Roaming\Microsoft\Windows\Start
        ' Menu\Programs\Startup" gives "Start Menu\Programs\Startup".
        Return GetApplicationDataFolderFromProfile(ProfilePath) & S_MICROSOFT_WINDOWS & sStartupFolderSuffix
    End Function

    Friend Overrides Function GetApplicationDataFolderFromProfile(ByVal ProfilePath As String) As String
        Return ProfilePath & "\AppData\Roaming"
    End Function

    Public Overrides Sub Go(ByVal bIsInstall As Boolean)
        ' Start with reading the startup folder of the interactive user:
        Dim iPos As Integer = m_sInteractiveUserStartupFolder.IndexOf(S_MICROSOFT_WINDOWS) ' We should be quite sure that this is only done once!
        ' Must be set before ReadProfiles. That method builds each profile's startup folder
        ' through GetStartupFolderFromProfile.
        sStartupFolderSuffix = m_sInteractiveUserStartupFolder.Substring(iPos + S_MICROSOFT_WINDOWS.Length)

        ' Fix all other profiles:
        If Not ReadProfiles() Then
            ' Nothing to do.
            Return ' --------------------------------------- RETURN ---------------------------------------
        End If

        ' Process, if customizations on interactive user's local profile are not customized
        ' (the setup program syncs these customizations up during setup). So, if customized, we
        ' do nothing since the system program already handles everything:
        If (Not m_bLocalSettingsNotCustomized) Then
            ' We do not do anything, setup already handles everything:
            Return ' --------------------------------------- RETURN ---------------------------------------
        End If

        ' False runs uninstall and any other value runs install.
        Select Case bIsInstall
            Case False
                PerformUninstallTasks()

            Case Else
                PerformInstallTasks()

        End Select
    End Sub

End Class
