' Modal recovery dialog shown when the Personal or Team database cannot be found. It offers three
' choices: browse for an existing file, create a new database in a chosen folder, or switch to the
' offline copy. Init must run first to supply the HKCU settings store. ResolvePath then sets up
' the captions, disables the offline choice when it cannot be used, and blocks in ShowDialog.
' cmdOK_Click fills m_sDbPath and hides the form only after a choice succeeds, which returns
' control to ResolvePath. ResolvePath then normalises the folder path and writes the path and the
' offline flag back to settings.
Option Strict On
Option Explicit On 

Imports System.Windows.Forms

Public Class FCodeDbPathInit

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    '
    '   Constants
    '
    Private Const S_REG_KEY As String = "Databases\Offline"

    Private Const S_PERSONAL_TITLE As String = "CodeSMART could not find the 'Personal.mdb' database."
    Private Const S_TEAM_TITLE As String = "CodeSMART could not find the 'Team.mdb' database."

    Private Const S_PERSONAL_RESOLUTION As String = "&Browse for an existing 'Personal.mdb' database"
    Private Const S_TEAM_RESOLUTION As String = "&Browse for an existing 'Team.mdb' database"


    '
    '   Private state variables
    '
    Private m_oAppSettings_HKCU As SolvaRen.CAppSettings

    ''' <summary>
    ''' Path the caller started from. It is used as the initial browse folder and as the default
    ''' result in cmdOK_Click.
    ''' </summary>
    Private m_sStartPath As String = ""
    ''' <summary>
    ''' True when the Team database is being resolved, False for the Personal one. It selects
    ''' captions, file names and settings keys throughout.
    ''' </summary>
    Private m_bUseTeam As Boolean
    ''' <summary>
    ''' Folder chosen in cmdOK_Click, ending in a backslash once ResolvePath returns. It stays empty
    ''' when no choice succeeded.
    ''' </summary>
    Private m_sDbPath As String = ""
    Private m_bIsInOfflineMode As Boolean


    Public Sub Init( _
        ByVal AppSettings_HKCUObject As SolvaRen.CAppSettings, _
        ByVal oDteMain As EnvDTE.DTE _
        )

        m_oAppSettings_HKCU = AppSettings_HKCUObject
        ' The offline state is reset on each Init. After that, only cmdOK_Click changes it.
        m_bIsInOfflineMode = False
    End Sub


    Public Function ResolvePath(ByVal StartPath As String, ByVal IsTeamDb As Boolean) As String

        m_bUseTeam = IsTeamDb
        m_sStartPath = StartPath
        If StartPath.Length = 0 Then
            lblPath.Text = "<No path currently specified>"
        Else
            lblPath.Text = StartPath
        End If
        ' Captions are swapped between the Team and Personal texts so one form serves both
        ' databases.
        lblLabel1.Text = CStr(IIf(m_bUseTeam, S_TEAM_TITLE, S_PERSONAL_TITLE))
        rdbBrowse.Text = CStr(IIf(m_bUseTeam, S_TEAM_RESOLUTION, S_PERSONAL_RESOLUTION))

        Dim bIsInOfflineMode As Boolean
        If m_bUseTeam Then
            ' Offline flags are stored as 0 or 1 under Databases\Offline. The default 0 means not
            ' offline.
            bIsInOfflineMode = CBool(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "TeamIsInOfflineMode", 0))
        Else
            bIsInOfflineMode = CBool(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "PersIsInOfflineMode", 0))
        End If
        ' When this database is already flagged as offline, the offline choice is disabled and
        ' marked unavailable. Otherwise it is disabled only if the offline file does not exist.
        If bIsInOfflineMode Then
            With rdbOffline
                .Text = .Text & " (offline file not available)."
            End With
            rdbOffline.Enabled = False
        Else
            ' The argument is True when looking for Personal.mdb, hence the negation of
            ' m_bUseTeam.
            If Not (AreOfflineDBsOK(Not m_bUseTeam)) Then
                rdbOffline.Enabled = False
                rdbOffline.Text = rdbOffline.Text & " (offline file not available)"
            End If
        End If

        ' Blocks until cmdOK_Click hides the form or the user closes it.
        ShowDialog()

        If m_sDbPath.Length > 0 Then
            ' Guarantees a trailing separator, so D:\Data becomes D:\Data\. A path already ending
            ' in a backslash is left as is.
            If Not (m_sDbPath.EndsWith("\")) Then
                m_sDbPath = m_sDbPath & "\"
            End If
            ResolvePath = m_sDbPath
            ' An offline choice does not overwrite the stored online path. The user-set path and
            ' its Yes marker are saved only for the browse and create choices.
            If Not (rdbOffline.Checked) Then
                'allow the user to use this path from now on
                If m_bUseTeam Then
                    m_oAppSettings_HKCU.SaveSetting("Databases", "TeamDbPath", CObj(m_sDbPath))
                    m_oAppSettings_HKCU.SaveSetting("Databases", "TeamDbPathSetByUser", "Yes")
                Else
                    m_oAppSettings_HKCU.SaveSetting("Databases", "PersonalDbPath", CObj(m_sDbPath))
                    m_oAppSettings_HKCU.SaveSetting("Databases", "PersonalDbPathSetByUser", "Yes")
                End If
            End If
        End If

        If m_bUseTeam Then
            ' The flag is 1 only when a path was resolved and the offline choice is checked. Every
            ' other outcome, including an empty result, stores 0.
            m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "TeamIsInOfflineMode", IIf(m_sDbPath.Length > 0 And rdbOffline.Checked = True, 1, 0))
        Else
            m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "PersIsInOfflineMode", IIf(m_sDbPath.Length > 0 And rdbOffline.Checked = True, 1, 0))
        End If
    End Function


    Public ReadOnly Property IsInOfflineMode() As Boolean
        Get
            ' Reflects the branch last taken in cmdOK_Click: True after choosing offline, False
            ' after browsing or creating.
            IsInOfflineMode = m_bIsInOfflineMode
        End Get
    End Property


    Private Function AreOfflineDBsOK(ByVal LookForPersonalDB As Boolean) As Boolean
        Dim sOfflineDbPath As String = ""
        Dim sOfflineDbFile As String = ""

        AreOfflineDBsOK = False

        ' The offline folder comes from the OfflineDBPath setting and gets a trailing backslash
        ' before the file name is appended.
        sOfflineDbPath = CStr(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "OfflineDBPath", ""))
        If Not (sOfflineDbPath.EndsWith("\")) Then
            sOfflineDbPath = sOfflineDbPath & "\"
        End If
        If LookForPersonalDB Then
            sOfflineDbFile = sOfflineDbPath & "Personal.mdb"
        Else
            sOfflineDbFile = sOfflineDbPath & "Team.mdb"
        End If

        Try
            ' Any failure while checking the file is treated the same as a missing file.
            AreOfflineDBsOK = System.IO.File.Exists(sOfflineDbFile)
        Catch ex As Exception
            AreOfflineDBsOK = False
        End Try
    End Function


    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' The start path is the default result. Each branch replaces it only on success, and the
        ' form stays open for another attempt when nothing succeeds.
        m_sDbPath = m_sStartPath
        If rdbBrowse.Checked Then
            Try
                Dim oDialog As OpenFileDialog
                m_bIsInOfflineMode = False
                oDialog = New OpenFileDialog()
                With oDialog
                    .DefaultExt = "*.mdb"
                    If m_bUseTeam Then
                        .FileName = "Team.mdb"
                        .Title = "CodeSMART - Select the location of the Team.mdb file"
                    Else
                        .FileName = "Personal.mdb"
                        .Title = "CodeSMART - Select the location of the Personal.mdb file"
                    End If
                    .CheckFileExists = True
                    .CheckPathExists = True
                    .Filter = "mdb files (*.mdb)|*.mdb"
                    .InitialDirectory = m_sStartPath
                    .Multiselect = False
                    .RestoreDirectory = True
                    .ShowHelp = False
                    .ShowReadOnly = False
                End With
                If oDialog.ShowDialog() = DialogResult.OK Then
                    m_sDbPath = oDialog.FileName
                    If m_bUseTeam Then
                        ' The chosen file must end in team.mdb regardless of case, or the result
                        ' is cleared. D:\Data\Team.mdb has its last backslash at index 7, so
                        ' Substring(0, 8) keeps the folder D:\Data\.
                        If Not (m_sDbPath.ToLower.EndsWith("team.mdb")) Then
                            m_sDbPath = ""
                        Else
                            m_sDbPath = m_sDbPath.Substring(0, m_sDbPath.LastIndexOf("\") + 1)
                        End If
                    Else
                        If Not (m_sDbPath.ToLower.EndsWith("personal.mdb")) Then
                            m_sDbPath = ""
                        Else
                            m_sDbPath = m_sDbPath.Substring(0, m_sDbPath.LastIndexOf("\") + 1)
                        End If
                    End If
                    ' The form is hidden only for a valid file, and the offline flag is cleared
                    ' first. A rejected or cancelled pick leaves the dialog showing.
                    If m_sDbPath.Trim.Length > 0 Then

                        If m_bUseTeam Then
                            m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "TeamIsInOfflineMode", 0)
                        Else
                            m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "PersIsInOfflineMode", 0)
                        End If
                        Me.Hide()
                    End If
                End If
            Catch ex As Exception
                Utils.ExceptionMessage("Exception while browsing for database.", ex)
            End Try
        ElseIf rdbCreate.Checked Then
            Try
                Dim oBFF As SolvaRen.CBrowseForFolderEx

                m_bIsInOfflineMode = False
                oBFF = New SolvaRen.CBrowseForFolderEx
                With oBFF
                    .InitialPath = m_sStartPath
                    .HWndOwner = Me.Handle.ToInt32()
                    If m_bUseTeam Then
                        .DialogTitle = "CodeSMART - Select the location of the new Team.mdb file"
                    Else
                        .DialogTitle = "CodeSMART - Select the location of the new Personal.mdb file"
                    End If
                    ' Restricts the folder picker to file-system directories.
                    .Flags = SolvaRen.EBrowseForFolderFlags.eBrowseForFolderFlag_ReturnOnlyFSDirs
                    If .Browse Then
                        m_sDbPath = .SelectedPath.Trim
                    End If
                End With
                oBFF = Nothing
                If m_sDbPath.Trim.Length > 0 Then

                    Dim sAppPath As String = ""
                    ' The template location falls back to the folder of this assembly when no
                    ' AppPath is stored. D:\App\X.dll becomes D:\App, without a trailing
                    ' backslash.
                    sAppPath = CStr(m_oAppSettings_HKCU.GetSetting("Settings", "AppPath", ""))
                    If sAppPath.Length = 0 Then
                        sAppPath = Me.GetType().Assembly.Location
                        sAppPath = sAppPath.Substring(0, sAppPath.LastIndexOf("\"))
                    End If
                    ' The form closes only if the new database was actually created in the chosen
                    ' folder. A failure keeps the dialog open.
                    If Utils.CreateDatabaseFromDtd(m_bUseTeam, sAppPath, m_sDbPath) Then
                        Me.Hide()
                    End If
                End If
            Catch ex As Exception
                Utils.ExceptionMessage("Exception while creating a new database.", ex)
            End Try
        ElseIf rdbOffline.Checked Then
            Try
                m_bIsInOfflineMode = True
                ' The offline folder is read from the same setting that AreOfflineDBsOK checks.
                ' The offline flag is then set to 1 before the form is hidden.
                m_sDbPath = CStr(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "OfflineDBPath", ""))
                If Not (m_sDbPath.EndsWith("\")) Then
                    m_sDbPath = m_sDbPath & "\"
                End If
                If m_sDbPath.Trim.Length > 0 Then
                    If m_bUseTeam Then
                        m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "TeamIsInOfflineMode", 1)
                    Else
                        m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "PersIsInOfflineMode", 1)
                    End If
                    Me.Hide()
                End If
            Catch ex As Exception
                Utils.ExceptionMessage("Exception while moving to the offline mode.", ex)
            End Try
        End If
    End Sub

End Class
