Imports DAO

''' <summary>
''' Holds the personal and team databases. Opening is delegated to the object given to SetCaObject,
''' which must be set before any open attempt.
''' </summary>
Public Class DbServer

    Private m_oDatabasePers As DAO.Database = Nothing
    Private m_oDatabaseTeam As DAO.Database = Nothing
    Private m_oCA As CodeAutomation   ' operational coding 

    Public Sub SetCaObject(ByVal CodeAutomationObject As CodeAutomation)

        m_oCA = CodeAutomationObject

    End Sub

    Public Property gDbCode() As DAO.Database
        Get
            ' May open the database on demand; returns Nothing if that fails.
            If InsureDbOpened() Then
                Return m_oDatabasePers
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As DAO.Database)
            ' Only stores the reference; nothing is opened or closed.
            m_oDatabasePers = value
        End Set

    End Property

    Public Property gDbTeam() As DAO.Database
        Get
            If Me.InsureDbTeamOpened() Then
                Return m_oDatabaseTeam
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As DAO.Database)
            m_oDatabaseTeam = value
        End Set

    End Property

    Public Function InsureDbOpened(Optional ByVal Force As Boolean = False) As Boolean

        Dim sTestOpenDbPers As String = ""

        ' Reading Name throws when the reference is Nothing or unusable; an empty name counts as
        ' not open.
        Try
            sTestOpenDbPers = m_oDatabasePers.Name
        Catch
        End Try

        If sTestOpenDbPers.Length = 0 Then
            m_oDatabasePers = Nothing   'make sure null in order fo InitCodeAutomation to do the job right. Problem was: if m_oDbCode was a local var stored in the Addin Object Collection for Document, it created a reference.. not null!
            m_oDatabaseTeam = Nothing

            ' Force is passed through; the result of the reinitialization is returned.
            Return m_oCA.InitCodeAutomation(Force)
        Else
            Return True
        End If

    End Function

    Public Function InsureDbTeamOpened(Optional ByVal Force As Boolean = False) As Boolean

        Dim sTestOpenDb As String = ""

        Try
            sTestOpenDb = m_oDatabaseTeam.Name
        Catch
        End Try

        ' A missing team database also drops the personal reference before reinitializing.
        If sTestOpenDb.Length = 0 Then
            m_oDatabasePers = Nothing   'make sure null in order fo InitCodeAutomation to do the job right. Problem was: if m_oDbCode was a local var stored in the Addin Object Collection for Document, it created a reference.. not null!
            m_oDatabaseTeam = Nothing

            Return m_oCA.InitCodeAutomation(Force)
        Else
            Return True
        End If

    End Function

    ' 9.5.3 RefreshToolbars From Teamcode and CodeAutomation
    Public Function RefreshDatabases() As Boolean

        ' Close is not wrapped here, so a failing close propagates and InitCodeAutomation is not
        ' reached.
        If m_oDatabasePers IsNot Nothing Then     ' this prevent closing the db after the automation has been already done. This one DBAddinSpecific = m_oDbCode 
            m_oDatabasePers.Close()
            m_oDatabasePers = Nothing
        End If
        If m_oDatabaseTeam IsNot Nothing Then     ' this prevent closing the db after the automation has been already done. This one DBAddinSpecific = m_oDbCode 
            m_oDatabaseTeam.Close()
            m_oDatabaseTeam = Nothing
        End If

        ' Reinitialization is always forced after both references are cleared.
        Return m_oCA.InitCodeAutomation(True)

    End Function

    Public Sub Release()

        ' fallback 
        ' if oAddIn had to try open db (and eventually create and update it if necessary) without sucess, don't try to close it

        If m_oDatabasePers IsNot Nothing Then
            ' Close errors are ignored so the reference is still cleared.
            Try
                m_oDatabasePers.Close()
            Catch
            End Try
            m_oDatabasePers = Nothing   ' important: database get opened from the CA Object (StartPoint); it is released at the CA Object (EndPoint)
        End If

        If m_oDatabaseTeam IsNot Nothing Then
            Try
                m_oDatabaseTeam.Close()
            Catch
            End Try
            m_oDatabaseTeam = Nothing   ' important: database get opened from the CA Object (StartPoint); it is released at the CA Object (EndPoint)
        End If

    End Sub

    Public Sub UpdateOfflineDatabases(ByVal AppSettingsObject As DraraRen.CAppSettings)

        ' Does nothing until SetCaObject has been called.
        If m_oCA IsNot Nothing Then
            m_oCA.UpdateOfflineDatabases()
        End If

    End Sub

End Class
