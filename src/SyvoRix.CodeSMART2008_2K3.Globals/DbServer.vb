Option Strict On
Option Explicit On

''' <summary>
''' Holds the personal and team DAO databases and asks the CodeAutomation object to reopen them when
''' they are missing. SetCaObject must be called before any Insure or Refresh call.
''' </summary>
Public Class DbServer

    'use a DAO.Database object to fill the collections
    'rather than a JRO.Connection object since Jet 3.51 (the
    'Jet version for VB5) does not support a number of join
    'queries needed to fill many collections.
    Private m_oDatabasePers As DAO.Database

    Private m_oDatabaseTeam As DAO.Database

    Private m_oCA As CodeAutomation

    '
    '   Construction / destruction
    '
    Public Sub New()

        m_oDatabasePers = Nothing
        m_oDatabaseTeam = Nothing
    End Sub


    '
    '   Public functions
    '
    Public Sub SetCaObject(ByVal CodeAutomationObject As CodeAutomation)
        m_oCA = CodeAutomationObject
    End Sub


    Public Property gDbCode() As DAO.Database
        Get
            ' The getter does not force setup. It returns Nothing when setup fails.
            If (InsureDbOpened(False)) Then
                gDbCode = m_oDatabasePers
            End If
        End Get
        Set(ByVal Value As DAO.Database)
            m_oDatabasePers = Value
        End Set
    End Property


    Public Property gDbTeam() As DAO.Database
        Get
            If (InsureDbTeamOpened(False)) Then
                gDbTeam = m_oDatabaseTeam
            End If
        End Get
        Set(ByVal Value As DAO.Database)
            m_oDatabaseTeam = Value
        End Set
    End Property


    Public Function InsureDbOpened(Optional ByVal Force As Boolean = False) As Boolean
        Dim bIsOK As Boolean
        Dim sDatabaseName As String = ""

        Try
            ' Reading Name throws when the database is Nothing or closed, which leaves the name
            ' empty.
            sDatabaseName = m_oDatabasePers.Name
        Catch ex As Exception
        End Try
        If (sDatabaseName.Length = 0) Then
            'no personal database
            'need to reset the team db and the personal db
            m_oDatabasePers = Nothing
            m_oDatabaseTeam = Nothing

            'try to setup
            bIsOK = m_oCA.InitCodeAutomation(Force)

            'InsureDbTeamOpened will use the team var
            'so set the return requirement
            InsureDbOpened = bIsOK
        Else
            'database open so all is well
            'and we can pick up a ref to the team db
            InsureDbOpened = True
        End If
    End Function


    Public Function InsureDbTeamOpened(Optional ByVal Force As Boolean = False) As Boolean
        Dim bIsOK As Boolean
        Dim sDatabaseName As String = ""

        Try
            sDatabaseName = m_oDatabaseTeam.Name
        Catch ex As Exception
        End Try
        If (sDatabaseName.Length = 0) Then
            'no team database
            'need to reset the team db and the personal db
            m_oDatabasePers = Nothing
            m_oDatabaseTeam = Nothing

            'try to setup
            bIsOK = m_oCA.InitCodeAutomation(Force)

            'we already called InsureDbOpened so no need
            'to do so again.
            InsureDbTeamOpened = bIsOK
        Else
            'database open so return
            InsureDbTeamOpened = True
        End If
    End Function


    Public Function RefreshDatabases() As Boolean
        'called by the Add-In object if
        'a desired database file has been
        'deleted (such as a user deleting
        'the Personal database file)
        If Not (m_oDatabasePers Is Nothing) Then
            ' Both databases are closed before the forced re-initialization, rather than only
            ' having their references dropped.
            m_oDatabasePers.Close()
            m_oDatabasePers = Nothing
        End If
        If Not (m_oDatabaseTeam Is Nothing) Then
            m_oDatabaseTeam.Close()
            m_oDatabaseTeam = Nothing
        End If
        RefreshDatabases = m_oCA.InitCodeAutomation(True)
    End Function


    Public Sub Release()

        If Not (m_oDatabasePers Is Nothing) Then
            ' Resume Next lets a failing Close still clear the reference and continue to the team
            ' database.
            On Error Resume Next
            m_oDatabasePers.Close()
            m_oDatabasePers = Nothing
        End If
        If Not (m_oDatabaseTeam Is Nothing) Then
            On Error Resume Next
            m_oDatabaseTeam.Close()
            m_oDatabaseTeam = Nothing
        End If
    End Sub


    Public Sub UpdateOfflineDatabases(ByVal AppSettingsObject As SolvaRen.CAppSettings)
        If Not m_oCA Is Nothing Then

            'update OFFLINE dbs
            m_oCA.UpdateOfflineDatabases()
        End If
    End Sub

End Class
