Imports System.IO
Imports System.Runtime.InteropServices
Imports DraraRen
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Opens the personal and team DAO code databases into the shared DbServer, asking for a folder
''' when the database file is missing.
''' </summary>
Public Class CodeAutomation
    '
    ' Sends a string to the debugger for display.
    '
    Private Declare Sub ODS Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

    '
    ' Namespace variables
    '
    Private m_dteMain As EnvDTE80.DTE2
    Private m_oAppSettings_HKCU As CAppSettings
    Private m_oDbServer As DbServer
    Private m_oWorkspace As DAO.Workspace
    Private m_bInitialized As Boolean
    Private m_bIsInOfflineMode As Boolean

    Public Sub New(ByVal DteObject As EnvDTE80.DTE2, _
                   ByVal AppSettingsObject_HKCU As CAppSettings, _
                   ByVal DbServerObject As DbServer, _
                   ByVal WorkspaceObject As DAO.Workspace)
        m_dteMain = DteObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oDbServer = DbServerObject
        m_oWorkspace = WorkspaceObject
        m_bInitialized = False

        '-- first access to code db deactivates offline mode (dialog may reactivate)
        m_oAppSettings_HKCU.SaveSetting("Databases\Offline", "PersIsInOfflineMode", 0)
        m_oAppSettings_HKCU.SaveSetting("Databases\Offline", "TeamIsInOfflineMode", 0)
    End Sub
    '
    ' 27-Aug-08
    '
    Public Function InitCodeAutomation(Optional ByVal Force As Boolean = False) As Boolean
        ' A call after success returns at once without reopening anything; pass Force to open both
        ' databases again.
        If m_bInitialized And Not Force Then Return m_bInitialized

        ' The personal database is opened first, and the team database is not tried if it fails.
        ' m_bInitialized stays False after any failure, so the next call tries again.
        If Not InitPersonalDB() Then Return False
        If Not InitTeamDB() Then Return False

        m_bInitialized = True
        Return True
    End Function
    '
    ' Update both offline databases by synchronizing the forms tables and setting the form definitions flags to 0 or 1
    ' See comments in the procedure itself for details.
    '
    Public Sub UpdateOfflineDatabases()
        Dim oOfflineUpdate As New AxCsTinyToolsNet10.COfflineUpdateClass

        oOfflineUpdate.Init(m_dteMain, Nothing, m_oAppSettings_HKCU, Nothing)
        oOfflineUpdate.UpdateOfflineDatabases()
    End Sub
    '
    ' Opens the team DAO code database
    '
    ' Out:
    '   oDbServer.dbTeam
    '
    Private Function InitTeamDB() As Boolean
        If m_oWorkspace Is Nothing Then Return False
        Try
            ' The stored 0 or 1 converts to Boolean, and any nonzero value selects the offline
            ' folder.
            Dim bIsInOfflineMode As Boolean = m_oAppSettings_HKCU.GetSetting("Databases\Offline", "TeamIsInOfflineMode", 0)
            ' -- update the path members
            Dim sPath As String = ""
            If bIsInOfflineMode = False Then
                sPath = CStr(m_oAppSettings_HKCU.GetSetting("Databases", "TeamDbPath", "")).Trim

                ' -- if no path is set, use the path ThisAddin as default (this path is
                ' -- provided only in special cases.)
                If sPath.Length = 0 Then
                    ' Folder paths keep a trailing backslash because the file name is appended
                    ' directly, e.g. "...\Databases\" & "Team.mdb".
                    sPath = (New DraraRen.CSuppGlobal).MyCsDocsFolder + "Databases\"       ' // 22-Sep-04
                End If

            Else
                sPath = CStr(m_oAppSettings_HKCU.GetSetting("Databases\Offline", "OfflineDbPath", "")).Trim

                ' -- if no path is set, use the path provided by ThisAddin as default
                If sPath.Length = 0 Then
                    sPath = (New DraraRen.CSuppGlobal).MyCsDocsFolder + "Databases\Offline\"       ' 06-Apr-05, 22-Sep-04
                End If
            End If
            '
            ' Open or Create Database
            '
            If sPath.Length > 0 Then
                ' The folder dialog runs only when the database file is not found in the chosen
                ' folder.
                If Not File.Exists(sPath + "Team.mdb") Then
                    sPath = ResolveCodeDbPath(sPath, True)
                End If
            Else
                sPath = ResolveCodeDbPath(sPath, True)
            End If

            ' An empty path from the dialog means no folder was chosen, so nothing is opened and
            ' initialization fails.
            If sPath.Length > 0 Then
                Try
                    ' This has its own handler so the message names the exact file that failed to
                    ' open.
                    m_oDbServer.gDbTeam = m_oWorkspace.OpenDatabase(sPath & "Team.mdb")
                Catch ex As Exception
                    Utils.ExceptionMessage("Exception while opening the team database '" & sPath & "Team.mdb'.", ex)
                    Return False
                End Try
                ' -- if the code database is opened in offline mode, we cannot save the path
                ' -- in HKCU
                If m_oDbServer.gDbTeam Is Nothing Then Return False
                ' m_bIsInOfflineMode is set only when a folder dialog ran, and it is shared by
                ' both databases. A dialog shown for the personal database therefore also governs
                ' this save.
                If m_bIsInOfflineMode = False Then m_oAppSettings_HKCU.SaveSetting("Databases", "TeamDbPath", sPath)
            Else
                Return False
            End If
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while initializing the 'Team.mdb' database.", ex)
            Return False
        End Try
        Return True
    End Function
    '
    ' Opens the personal DAO code database
    '
    ' Out:
    '   oDbServer.dbCode
    '
    Private Function InitPersonalDB() As Boolean
        If m_oWorkspace Is Nothing Then Return False
        Try
            Dim bIsInOfflineMode As Boolean = m_oAppSettings_HKCU.GetSetting("Databases\Offline", "PersIsInOfflineMode", 0)
            ' -- update the path members
            Dim sPath As String = ""
            If bIsInOfflineMode = False Then
                sPath = CStr(m_oAppSettings_HKCU.GetSetting("Databases", "PersonalDbPath", "")).Trim

                ' -- if no path is set, use the path ThisAddin as default (this path is
                ' -- provided only in special cases.)
                If sPath.Length = 0 Then
                    sPath = (New DraraRen.CSuppGlobal).MyCsDocsFolder + "Databases\"       ' // 22-Sep-04
                End If

            Else
                sPath = CStr(m_oAppSettings_HKCU.GetSetting("Databases\Offline", "OfflineDbPath", "")).Trim

                ' -- if no path is set, use the path provided by ThisAddin as default
                If sPath.Length = 0 Then
                    sPath = (New DraraRen.CSuppGlobal).MyCsDocsFolder + "Databases\Offline\"       ' 06-Apr-05, 22-Sep-04
                End If
            End If
            '
            ' Open or Create Database
            '
            If sPath.Length > 0 Then
                ' The folder dialog runs only when the database file is not found in the chosen
                ' folder.
                If Not File.Exists(sPath + "Personal.mdb") Then
                    sPath = ResolveCodeDbPath(sPath, False)
                End If
            Else
                sPath = ResolveCodeDbPath(sPath, False)
            End If

            If sPath.Length > 0 Then
                ' Databases opened by an earlier call are closed first, so no handle or file lock
                ' is left open. (The gDbCode getter would reopen through InitCodeAutomation.)
                m_oDbServer.Release()
                Try
                    m_oDbServer.gDbCode = m_oWorkspace.OpenDatabase(sPath & "Personal.mdb")
                Catch ex As Exception
                    Utils.ExceptionMessage("Exception while opening the personal database '" & sPath & "Personal.mdb'.", ex)
                    Return False
                End Try
                ' -- if the code database is opened in offline mode, we cannot save the path
                ' -- in HKCU
                If m_oDbServer.gDbCode Is Nothing Then Return False
                ' The chosen path is remembered for the next start unless the last folder dialog
                ' reported offline mode.
                If m_bIsInOfflineMode = False Then m_oAppSettings_HKCU.SaveSetting("Databases", "PersonalDbPath", sPath)
            Else
                Return False
            End If
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while initializing the 'Personal.mdb' database.", ex)
            Return False
        End Try
        Return True
    End Function
    '
    ' Checks, if the path comes with filename - if it does, remove it
    ' Append \, if no trailing \ exists
    '               // 22-Apr-04
    '
    Private Function ResolveCodeDbPath(ByVal StartPath As String, ByVal IsTeamDb As Boolean) As String
        ' -- init personal path 22-Apr-04 (the navigation (open folder dialog) is
        ' -- done in a new class FCodeDbPathInit
        Dim oFCodeDbPathInit As New FCodeDbPathInit
        oFCodeDbPathInit.Init(m_oAppSettings_HKCU)
        Dim sPath As String = oFCodeDbPathInit.ResolvePath(StartPath, IsTeamDb)
        ' The offline state from the dialog is kept in a member, where the path-saving step reads
        ' it after the database opens.
        m_bIsInOfflineMode = oFCodeDbPathInit.IsInOfflineMode
        ' Callers test only Length, so a path of only spaces becomes empty and counts as no
        ' folder.
        Return sPath.Trim
    End Function
End Class
