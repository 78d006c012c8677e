Option Strict Off
Option Explicit On

Imports DAO
Imports EnvDTE
Imports SyvoRix.Utility

''' <summary>
''' This class provides automation of the CodeSMART features.
''' </summary>
Public Class CodeAutomation
#Region " Variable Declarations "

    ''' <summary>
    ''' Set True only by InitCodeAutomation after both databases open, and never reset here, so
    ''' later calls return at once unless Force is passed.
    ''' </summary>
    Dim m_bInitialized As Boolean
    ''' <summary>
    ''' Changed only by ResolveCodeDbPath. When the database file already exists at the configured
    ''' path, the resolver is skipped and this keeps its earlier value, False at start.
    ''' </summary>
    Dim m_bIsInOfflineMode As Boolean
    Dim m_dteMain As DTE
    Dim m_oAppSettings_HKCU As SolvaRen.CAppSettings
    Dim m_oDbServer As DbServer
    Dim m_oWorkspace As Workspace

#End Region

#Region " Constructor "

    ''' <summary>
    ''' DbServer and Workspace are shared with the caller; the opened databases are stored on
    ''' DbServer, not held in this class.
    ''' </summary>
    Public Sub New(ByVal DteObject As DTE, ByVal AppSettingsObject_HKCU As SolvaRen.CAppSettings, _
                   ByVal DbServerObject As DbServer, ByVal WorkspaceObject As Workspace)

        m_dteMain = DteObject
        m_oAppSettings_HKCU = AppSettingsObject_HKCU
        m_oDbServer = DbServerObject
        m_oWorkspace = WorkspaceObject

        m_bInitialized = False

        'Clear the offline settings in the registry as this is the startup state
        With m_oAppSettings_HKCU
            ' With both flags at 0, the first InitPersonalDB and InitTeamDB read the online path
            ' keys rather than OfflineDbPath.
            .SaveSetting("Databases\Offline", "PersIsInOfflineMode", 0)
            .SaveSetting("Databases\Offline", "TeamIsInOfflineMode", 0)
        End With

    End Sub

#End Region

#Region " InitCodeAutomation "

    ''' <summary>
    ''' Returns True only when both databases open. A forced run that fails returns False but leaves
    ''' m_bInitialized as it was.
    ''' </summary>
    Public Function InitCodeAutomation(Optional ByVal Force As Boolean = False) As Boolean
        Dim bSuccess As Boolean

        'Check to see if previously initialized
        If m_bInitialized And (Not Force) Then
            Return m_bInitialized
        End If

        'Assume the worst
        bSuccess = False

        ' The personal database is opened first; if it fails, the team database is not attempted.
        If InitPersonalDB() = True Then
            If InitTeamDB() = True Then
                m_bInitialized = True 'Initialization is complete
                bSuccess = True
            End If
        End If

        'Return the result
        Return bSuccess
    End Function

#End Region

#Region " UpdateOfflineDatabases "

    Public Sub UpdateOfflineDatabases()
        Dim oOfflineUpdate As New AxCsTinyToolsNet2K3.COfflineUpdate

        With oOfflineUpdate
            .Init(m_dteMain, Nothing, m_oAppSettings_HKCU, Nothing) 'Note that AppSettings_HKLM is not needed here
            .UpdateOfflineDatabases()
        End With

        oOfflineUpdate = Nothing
    End Sub

#End Region

#Region " InitTeamDB "

    ''' <summary>
    ''' Opens Team.mdb into m_oDbServer.gDbTeam and returns True only on success. Any exception
    ''' shows one message and returns False.
    ''' </summary>
    Private Function InitTeamDB() As Boolean
        Dim bIsInOfflineMode As Boolean
        Dim bSuccess As Boolean
        Dim sTeamDbNameAndPath As String = ""
        Dim oCsGlobal As SolvaRen.CSuppGlobal

        'Assume the worst
        bSuccess = False

        Try
            'Create the CodeSMART AddOn global object
            oCsGlobal = New SolvaRen.CSuppGlobal

            'Determine if in offline mode
            bIsInOfflineMode = CBool(m_oAppSettings_HKCU.GetSetting("Databases\Offline", "TeamIsInOfflineMode", 0))

            ' Stored and default paths are folders; "Team.mdb" is appended directly, so a stored
            ' path must end with a backslash, e.g. "...\Databases\" gives
            ' "...\Databases\Team.mdb".
            If bIsInOfflineMode = False Then
                'Get the current online team database name and path
                sTeamDbNameAndPath = CStr(m_oAppSettings_HKCU.GetSetting("Databases", "TeamDbPath", "")).Trim
                If sTeamDbNameAndPath.Length = 0 Then
                    sTeamDbNameAndPath = oCsGlobal.MyCsDocsFolder & "Databases\"
                End If
            Else
                'Get the offline team database name and path
                sTeamDbNameAndPath = CStr(m_oAppSettings_HKCU.GetSetting("Databases\Offline", "OfflineDbPath", "")).Trim
                If sTeamDbNameAndPath.Length = 0 Then
                    sTeamDbNameAndPath = oCsGlobal.MyCsDocsFolder & "Databases\Offline\"
                End If
            End If

            'Resolve the team database path
            If sTeamDbNameAndPath.Length > 0 Then
                ' The resolver runs only when Team.mdb is missing from the folder; an existing
                ' file is used as is.
                If Not IO.File.Exists(sTeamDbNameAndPath & "Team.mdb") Then
                    sTeamDbNameAndPath = ResolveCodeDbPath(sTeamDbNameAndPath, True)
                End If
            Else
                sTeamDbNameAndPath = ResolveCodeDbPath(sTeamDbNameAndPath, True)
            End If

            ' An empty resolved path returns False without any message.
            If sTeamDbNameAndPath.Length > 0 Then
                'Attempt to open the team database that is either at the newly resolved
                'location or already exists at the previously resolved location
                Try
                    'Open the team database
                    m_oDbServer.gDbTeam = m_oWorkspace.OpenDatabase(sTeamDbNameAndPath & "Team.mdb")
                    'Success
                Catch ex As Exception
                    ' Returns here so the outer handler does not show a second message.
                    Utils.ExceptionMessage("Exception while opening the team database '" & sTeamDbNameAndPath & "Team.mdb'.", ex)
                    Return False
                End Try

                ' CheckLanguages can add a row before the path is saved. The path is saved only
                ' while the resolver has not reported offline mode, so an offline location never
                ' replaces TeamDbPath.
                If (Not m_oDbServer.gDbTeam Is Nothing) Then

                    'Verify languages
                    CheckLanguages(m_oDbServer.gDbTeam)

                    'Verify that we are not in offline mode at this point
                    If (Not m_bIsInOfflineMode) Then
                        'Save the team database path settings
                        m_oAppSettings_HKCU.SaveSetting("Databases", "TeamDbPath", sTeamDbNameAndPath)
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while initializing the 'Team.mdb' database.", ex)
            Return False
        End Try

        'Return the result
        Return True
    End Function

#End Region

#Region " InitPersonalDB "

    ''' <summary>
    ''' Same steps as InitTeamDB for Personal.mdb, gDbCode and PersonalDbPath. In offline mode both
    ''' functions read the same OfflineDbPath key.
    ''' </summary>
    Private Function InitPersonalDB() As Boolean
        Dim bIsInOfflineMode As Boolean
        Dim bSuccess As Boolean
        Dim sPersonalDbNameAndPath As String = ""
        Dim oCsGlobal As SolvaRen.CSuppGlobal

        'Assume the worst
        bSuccess = False

        Try
            'Create the CodeSMART AddOn global object
            oCsGlobal = New SolvaRen.CSuppGlobal

            'Determine if in offline mode
            bIsInOfflineMode = CBool(m_oAppSettings_HKCU.GetSetting("Databases\Offline", "PersIsInOfflineMode", 0))

            If bIsInOfflineMode = False Then
                'Get the current online personal database name and path
                sPersonalDbNameAndPath = CStr(m_oAppSettings_HKCU.GetSetting("Databases", "PersonalDbPath", "")).Trim
                If sPersonalDbNameAndPath.Length = 0 Then
                    sPersonalDbNameAndPath = oCsGlobal.MyCsDocsFolder & "Databases\"
                End If
            Else
                'Get the offline personal database name and path
                sPersonalDbNameAndPath = CStr(m_oAppSettings_HKCU.GetSetting("Databases\Offline", "OfflineDbPath", "")).Trim
                If sPersonalDbNameAndPath.Length = 0 Then
                    sPersonalDbNameAndPath = oCsGlobal.MyCsDocsFolder & "Databases\Offline\"
                End If
            End If

            'Resolve the personal database path
            If sPersonalDbNameAndPath.Length > 0 Then
                If Not IO.File.Exists(sPersonalDbNameAndPath & "Personal.mdb") Then
                    sPersonalDbNameAndPath = ResolveCodeDbPath(sPersonalDbNameAndPath, False)
                End If
            Else
                sPersonalDbNameAndPath = ResolveCodeDbPath(sPersonalDbNameAndPath, False)
            End If

            If sPersonalDbNameAndPath.Length > 0 Then
                'Attempt to open the personal database that is either at the newly resolved
                'location or already exists at the previously resolved location
                ' Databases opened by an earlier call are closed first, so no handle or file lock
                ' is left open.
                m_oDbServer.Release()
                Try
                    'Open the personal database
                    m_oDbServer.gDbCode = m_oWorkspace.OpenDatabase(sPersonalDbNameAndPath & "Personal.mdb")
                    'Success
                Catch ex As Exception
                    Utils.ExceptionMessage("Exception while opening the personal database '" & sPersonalDbNameAndPath & "Personal.mdb'.", ex)
                    Return False
                End Try

                If (Not m_oDbServer.gDbCode Is Nothing) Then
                    'Verify languages
                    CheckLanguages(m_oDbServer.gDbCode)

                    'Verify that we are not in offline mode at this point
                    If (Not m_bIsInOfflineMode) Then
                        'Save the personal database path settings
                        m_oAppSettings_HKCU.SaveSetting("Databases", "PersonalDbPath", sPersonalDbNameAndPath)
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Utils.ExceptionMessage("Exception while initializing the 'Personal.mdb' database.", ex)
            Return False
        End Try

        'Return the result
        Return True
    End Function

#End Region

#Region " CheckLanguages "

    ''' <summary>
    ''' Makes sure the Languages table holds a row whose Name, trimmed and compared in lower case,
    ''' is "visual c++". If none does, one is added with LangType 3. Rows with a null Name are
    ''' skipped.
    ''' </summary>
    Private Sub CheckLanguages(ByVal dbX As Database)
        Dim rs As Recordset
        Dim sName As String = ""
        Dim bVisualCPPExists As Boolean

        ' Nothing is checked unless DbServer reports an opened database; that test is on DbServer,
        ' not on dbX.
        If m_oDbServer.InsureDbOpened(False) = True Then
            rs = dbX.OpenRecordset("Languages", RecordsetTypeEnum.dbOpenTable)

            If Not rs Is Nothing Then
                bVisualCPPExists = False

                With rs
                    While (Not rs.EOF)
                        If (Not IsDBNull(rs.Fields("Name").Value)) Then
                            sName = CStr(rs.Fields("Name").Value)
                            If sName.Trim.ToLower.Equals("visual c++") Then
                                bVisualCPPExists = True
                            End If
                        End If

                        rs.MoveNext()
                    End While

                    'Add Visual C++ language as it can be missing which causes the app to crash
                    If bVisualCPPExists = False Then
                        ' From here to the end of the procedure every error is skipped, including
                        ' those from Close. A failed AddNew or Update adds no row and raises
                        ' nothing.
                        On Error Resume Next
                        ' On an empty table these moves raise errors, which are skipped.
                        rs.MoveFirst()
                        rs.MoveLast()

                        rs.AddNew()

                        With rs.Fields
                            .Item("Name").Value = "Visual C++"
                            .Item("LangType").Value = 3
                        End With

                        rs.Update()
                    End If
                End With

                rs.Close()
                rs = Nothing
            End If
        End If
    End Sub

#End Region

#Region " ResolveCodeDbPath "

    ''' <summary>
    ''' Passes the start folder to FCodeDbPathInit and returns its path trimmed, so a blank result
    ''' comes back as an empty string.
    ''' </summary>
    Private Function ResolveCodeDbPath(ByVal StartPath As String, ByVal IsTeamDb As Boolean) As String
        Dim oCodeDbPathInit As FCodeDbPathInit
        Dim sResultPath As String = ""

        'Attempt to initialize the Team or Personal (depending on value of the IsTeamDb parameter) database location
        oCodeDbPathInit = New FCodeDbPathInit
        oCodeDbPathInit.Init(m_oAppSettings_HKCU, m_dteMain)
        sResultPath = oCodeDbPathInit.ResolvePath(StartPath, IsTeamDb)
        ' This is the only place the offline flag changes; the Init functions read it afterwards
        ' to decide whether to save the path.
        m_bIsInOfflineMode = oCodeDbPathInit.IsInOfflineMode
        oCodeDbPathInit = Nothing

        Return sResultPath.Trim()
    End Function

#End Region

End Class
