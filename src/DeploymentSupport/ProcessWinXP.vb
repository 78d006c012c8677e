Option Explicit On
Option Strict On

''' <summary>
''' Profile layout in which each folder sits at the same path relative to the profile root as it
''' does for the interactive user.
''' </summary>
Public Class ProcessWinXP
    Inherits ProcessWindowsBase

    Private sApplicationDataFolderSuffix As String
    Private sStartupFolderSuffix As String

    Friend Overrides Function GetStartupFolderFromProfile(ByVal ProfilePath As String) As String
        Return ProfilePath & "\" & sStartupFolderSuffix
    End Function

    Friend Overrides Function GetApplicationDataFolderFromProfile(ByVal ProfilePath As String) As String
        Return ProfilePath & "\" & sApplicationDataFolderSuffix
    End Function

    Public Overrides Sub Go(ByVal bIsInstall As Boolean)
        ' Start with reading suffixes for all relevant folders for the interactive user:
        Dim sAppDataStartupFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

        Dim iPos As Integer = sAppDataStartupFolder.LastIndexOf("\")
        ' Keeps only the last segment, so "C:\Documents and Settings\A\Application Data" gives
        ' "Application Data". Application data must sit directly under the profile root for
        ' this to hold.
        sApplicationDataFolderSuffix = sAppDataStartupFolder.Substring(iPos + 1)

        iPos = m_sInteractiveUserStartupFolder.LastIndexOf("\")
        ' Going three backslashes back from the end keeps the last three segments.
        ' "...\A\Start Menu\Programs\Startup" gives "Start Menu\Programs\Startup".
        Dim iPos2 As Integer = m_sInteractiveUserStartupFolder.LastIndexOf("\", iPos - 1)
        Dim iPos3 As Integer = m_sInteractiveUserStartupFolder.LastIndexOf("\", iPos2 - 1)
        ' Both suffixes must be set before ReadProfiles, which builds folder paths from them.
        sStartupFolderSuffix = m_sInteractiveUserStartupFolder.Substring(iPos3 + 1)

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

        Select Case bIsInstall
            Case False
                PerformUninstallTasks()

            Case Else
                PerformInstallTasks()

        End Select
    End Sub

End Class
