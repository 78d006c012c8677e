' Runs a modal dialog that lets the user recover when the Personal or Team database cannot be
' found, by browsing for an existing file, creating a new one, or switching to the offline copy.
' The caller must call Init first to supply the settings store, then ResolvePath. ResolvePath sets
' up the labels and the offline option, shows the form, and once the form is hidden stores the
' chosen folder and offline flag. The OK handler does the actual work for the checked option; it
' leaves the folder in m_sDbPath and hides the form only on success. IsInOfflineMode then reports
' whether the last OK chose the offline branch.
Option Strict On
Option Explicit On 

Imports EnvDTE


Partial Public Class FCodeDbPathInit

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    '-------------------------------------------------------------------------'
    '   CONSTANTS                                                             '
    '-------------------------------------------------------------------------'
    Private Const S_REG_KEY As String = "Databases\Offline"
    ''' <summary>
    ''' The titles are shown in lblLabel1 and the resolution texts in rdbBrowse; m_bUseTeam chooses
    ''' between each pair.
    ''' </summary>
    Private Const S_PERSONAL_TITLE As String = _
        "CodeSMART could not find the 'Personal.mdb' database."
    Private Const S_TEAM_TITLE As String = _
        "CodeSMART could not find the 'Team.mdb' database."
    ''' <summary>
    ''' The ampersand marks the access key of the radio button text.
    ''' </summary>
    Private Const S_PERSONAL_RESOLUTION As String = _
        "&Browse for an existing 'Personal.mdb' database"
    Private Const S_TEAM_RESOLUTION As String = _
        "&Browse for an existing 'Team.mdb' database"

    '-------------------------------------------------------------------------'
    '   MEMBER VARIABLES                                                      '
    '-------------------------------------------------------------------------'
    Private m_oAppSettings_HKCU As CyvaTor.CAppSettings
    ''' <summary>
    ''' Holds the path passed to ResolvePath. Each OK click resets m_sDbPath to it, and both browse
    ''' dialogs open there.
    ''' </summary>
    Private m_sStartPath As String = ""
    ''' <summary>
    ''' Selects team or personal for every label, file name and settings key used by the form.
    ''' </summary>
    Private m_bUseTeam As Boolean
    ''' <summary>
    ''' Holds the resulting folder, with a trailing backslash once ResolvePath finishes. An empty
    ''' string means nothing usable was chosen.
    ''' </summary>
    Private m_sDbPath As String = ""
    ''' <summary>
    ''' Set by whichever OK branch runs last; Init resets it to False.
    ''' </summary>
    Private m_bIsInOfflineMode As Boolean

    '-------------------------------------------------------------------------'
    '   METHODS: Public                                                       '
    '-------------------------------------------------------------------------'
    '-------------------------------------------------------------------------'
    '   METHOD:     Init                                                      '
    '   PARAMETERS: ["Input" Settings object containing the AppSettings       '
    '               objects for the CodeSMART settings]                       '
    '   PURPOSE:    Initializes the AppSettings Library Object               '
    '-------------------------------------------------------------------------'
    Public Sub Init( _
        ByVal AppSettings_HKCUObject As CyvaTor.CAppSettings, _
        ByVal oDteMain As DTE)

        ' The settings object must be set before ResolvePath, because ResolvePath and the OK
        ' handler read it without a null check. The DTE argument is not kept.
        m_oAppSettings_HKCU = AppSettings_HKCUObject
        m_bIsInOfflineMode = False
    End Sub

    '-------------------------------------------------------------------------'
    '   METHOD:     ResolvePath                                               '
    '-------------------------------------------------------------------------'
    Public Function ResolvePath(ByVal StartPath As String, _
        ByVal IsTeamDb As Boolean) As String

        ' Holds the offline flag stored for this database by an earlier run.
        Dim bPrevOfflineMode As Boolean
        m_bUseTeam = IsTeamDb

        'Store the start path.
        m_sStartPath = StartPath

        'Put together vars tied to the start path.
        If StartPath.Length = 0 Then
            lblPath.Text = "<No path currently specified>"
        Else
            lblPath.Text = StartPath
        End If

        'Show the appropriate message.
        lblLabel1.Text = CStr(IIf(m_bUseTeam, S_TEAM_TITLE, S_PERSONAL_TITLE))
        rdbBrowse.Text = CStr(IIf(m_bUseTeam, S_TEAM_RESOLUTION, S_PERSONAL_RESOLUTION))

        'Init the start mode.
        If m_bUseTeam Then
            ' GetSetting's default of 0 makes a never-saved flag read as not offline.
            bPrevOfflineMode = CBool( _
                m_oAppSettings_HKCU.GetSetting(S_REG_KEY, _
                "TeamIsInOfflineMode", 0))
        Else
            bPrevOfflineMode = CBool( _
                m_oAppSettings_HKCU.GetSetting(S_REG_KEY, _
                "PersIsInOfflineMode", 0))
        End If

        ' If the database was already marked offline, the offline option is disabled outright.
        ' Otherwise it stays enabled only when the matching offline file exists.
        If bPrevOfflineMode Then
            rdbOffline.Text &= " (offline file not available)."
            rdbOffline.Enabled = False
        Else

            ' Passing Not m_bUseTeam makes the check look for Team.mdb when resolving the team
            ' database and Personal.mdb otherwise.
            If Not AreOfflineDBsOK(Not m_bUseTeam) Then
                'The appropriate personal one does not exist.
                rdbOffline.Enabled = False
                rdbOffline.Text &= " (offline file not available)"
            End If
        End If
        'Display the form.
        Me.ShowDialog()

        'Make the path proper.
        If (m_sDbPath.Length > 0) Then
            ' Guarantees a trailing separator, so "C:\Db" becomes "C:\Db\"; a browse result
            ' already ends with one.
            If (Not m_sDbPath.EndsWith("\")) Then
                m_sDbPath &= "\"
            End If
            ' An offline choice is not saved as the database path. Only browse and create results
            ' are stored, together with the SetByUser marker.
            If (Not rdbOffline.Checked) Then
                If m_bUseTeam Then
                    'Save the new path.
                    m_oAppSettings_HKCU.SaveSetting( _
                        "Databases", "TeamDbPath", CObj(m_sDbPath))
                    m_oAppSettings_HKCU.SaveSetting( _
                        "Databases", "TeamDbPathSetByUser", "Yes")
                Else
                    'Save the new path.
                    m_oAppSettings_HKCU.SaveSetting( _
                        "Databases", "PersonalDbPath", CObj(m_sDbPath))
                    m_oAppSettings_HKCU.SaveSetting( _
                        "Databases", "PersonalDbPathSetByUser", "Yes")
                End If
            End If
        End If

        'Save whether this found database is truly online via "OK" clicking.
        If m_bUseTeam Then
            ' Stores 1 only when a path came back and the offline option is checked; any other
            ' outcome, including closing with an empty path, stores 0.
            m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "TeamIsInOfflineMode", _
                IIf((m_sDbPath.Length > 0) And rdbOffline.Checked, 1, 0))
        Else
            m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "PersIsInOfflineMode", _
                IIf((m_sDbPath.Length > 0) And rdbOffline.Checked, 1, 0))
        End If

        ' Returns the folder with a trailing backslash, or an empty string when no choice
        ' succeeded.
        ResolvePath = m_sDbPath
    End Function

    '-------------------------------------------------------------------------'
    '   METHOD:     IsInOfflineMode                                           '
    '   PURPOSE:    Returns true if the user chose to work in offline mode.  '
    '-------------------------------------------------------------------------'
    Public ReadOnly Property IsInOfflineMode() As Boolean
        Get
            ' Reflects the branch taken by the last OK click, not the stored offline flag.
            Return m_bIsInOfflineMode
        End Get
    End Property

    '-------------------------------------------------------------------------'
    '   METHODS: Private                                                      '
    '-------------------------------------------------------------------------'
    Private Function AreOfflineDBsOK(ByVal LookForPersonalDB As Boolean) As Boolean
        'Get the path to the offline db's.
        Dim sDbPath As String = ""
        ' Reads the offline folder from the same setting the offline branch of the OK handler
        ' uses.
        Dim sPathToTest As String = ""
        sDbPath = CStr( _
            m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "OfflineDBPath", ""))
        If (Not sDbPath.EndsWith("\")) Then
            ' An empty setting becomes "\", so the test then looks in the root of the current
            ' drive.
            sDbPath &= "\"
        End If

        'Make the path to test.
        If LookForPersonalDB Then
            sPathToTest = sDbPath & "Personal.mdb"
        Else
            sPathToTest = sDbPath & "Team.mdb"
        End If

        'Does the requested DB exist?
        Try
            ' Any exception during the existence check is mapped to False, leaving the offline
            ' option disabled.
            AreOfflineDBsOK = System.IO.File.Exists(sPathToTest)
        Catch
            AreOfflineDBsOK = False
        End Try
    End Function

    '-------------------------------------------------------------------------'
    '   EVENT HANDLERS                                                        '
    '-------------------------------------------------------------------------'
    Private Sub cmdOK_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles cmdOK.Click

        'Prepare to return the path entered if the OK button is clicked.
        m_sDbPath = m_sStartPath

        ' Every click starts from the start path, so a failed branch leaves either the start path
        ' or an empty string. If no option is checked, nothing happens and the form stays open.
        If rdbBrowse.Checked Then
            Try
                'Indicate that we are not in offline mode.
                m_bIsInOfflineMode = False
                Dim dlgLocateDB As New OpenFileDialog
                With dlgLocateDB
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
                    ' The file dialog opens in the start path.
                    .InitialDirectory = m_sStartPath
                    .Multiselect = False
                    .RestoreDirectory = True
                    .ShowHelp = False
                    .ShowReadOnly = False
                End With
                ' Cancelling the file dialog clears the path and leaves this form open so another
                ' option can be tried.
                If dlgLocateDB.ShowDialog() = DialogResult.OK Then
                    m_sDbPath = dlgLocateDB.FileName

                    'Validate that the selected database is the proper (personal/team).
                    If m_bUseTeam Then
                        ' The file name is compared without regard to case; for example,
                        ' "D:\Share\TEAM.MDB" yields "D:\Share\". Only the ending is compared, so
                        ' "MyTeam.mdb" also passes. Any other file clears the path.
                        If Not m_sDbPath.ToLower.EndsWith("team.mdb") Then
                            m_sDbPath = ""
                        Else
                            m_sDbPath = m_sDbPath.Substring(0, _
                                m_sDbPath.LastIndexOf("\") + 1)
                        End If
                    Else
                        If Not m_sDbPath.ToLower.EndsWith("personal.mdb") Then
                            m_sDbPath = ""
                        Else
                            m_sDbPath = m_sDbPath.Substring(0, _
                                m_sDbPath.LastIndexOf("\") + 1)
                        End If
                    End If
                    ' Only an accepted file resets the offline flag and hides the form, which ends
                    ' ShowDialog inside ResolvePath.
                    If m_sDbPath.Trim.Length > 0 Then
                        'Save off the offline state.
                        If m_bUseTeam Then
                            m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, _
                              "TeamIsInOfflineMode", 0)
                        Else
                            m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, _
                              "PersIsInOfflineMode", 0)
                        End If
                        Me.Hide()
                    End If
                Else
                    m_sDbPath = ""
                End If
            Catch oException As Exception
                ' Errors are reported and the form stays open.
                Utils.ExceptionMessage("Exception while browsing for database.", oException)
            End Try
        ElseIf rdbCreate.Checked Then

            Try
                'Indicate that we are not in offline mode.
                m_bIsInOfflineMode = False
                Dim oBrowseDlg As New CyvaTor.CBrowseForFolderEx()
                With oBrowseDlg
                    .InitialPath = m_sStartPath
                    ' The folder browser takes the owner window as a 32-bit handle.
                    .HWndOwner = Me.Handle.ToInt32
                    If m_bUseTeam Then
                        .DialogTitle = "CodeSMART - Select the location of the new Team.mdb file"
                    Else
                        .DialogTitle = "CodeSMART - Select the location of the new Personal.mdb file"
                    End If
                    .Flags = CyvaTor.EBrowseForFolderFlags.eBrowseForFolderFlag_UseNewUI
                    ' If Browse returns False, m_sDbPath keeps the start path set at the top of
                    ' the handler, so the creation below targets that folder when it is not empty.
                    If .Browse() Then
                        m_sDbPath = .SelectedPath.Trim
                    End If
                End With

                'Save the new path.
                If m_sDbPath.Trim.Length > 0 Then
                    Dim strAppPath As String = ""

                    ' Get the installation path.
                    strAppPath = CStr( _
                        m_oAppSettings_HKCU.GetSetting("Settings", "AppPath", ""))
                    ' Falls back to the folder of this assembly. For example, "C:\App\x.dll"
                    ' becomes "C:\App", without a trailing backslash.
                    If strAppPath.Length = 0 Then
                        'Get the application path.
                        strAppPath = Me.GetType.Assembly.Location
                        strAppPath = strAppPath.Substring(0, strAppPath.LastIndexOf("\"))
                    End If

                    'Create the database here.
                    If Utils.CreateDatabaseFromDtd( _
                        m_bUseTeam, _
                        strAppPath, m_sDbPath) Then
                        ' The form is hidden only when creation reports success; otherwise the
                        ' path is cleared and the user can choose again.
                        Me.Hide()
                    Else
                        m_sDbPath = ""
                    End If
                End If
            Catch oException As Exception
                Utils.ExceptionMessage("Exception while creating a new database.", oException)
            End Try
        ElseIf rdbOffline.Checked Then
            Try
                'Indicate that we are in offline mode.
                m_bIsInOfflineMode = True
                ' Takes the same offline folder setting that AreOfflineDBsOK checked when the
                ' option was enabled.
                m_sDbPath = CStr( _
                    m_oAppSettings_HKCU.GetSetting(S_REG_KEY, _
                    "OfflineDBPath", ""))
                If (Not m_sDbPath.EndsWith("\")) Then
                    m_sDbPath &= "\"
                End If
                ' Because a backslash is appended above, this test passes even when the setting is
                ' empty, since the path becomes "\".
                If m_sDbPath.Trim.Length > 0 Then
                    'Save off the offline state to ON.
                    If m_bUseTeam Then
                        m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, _
                          "TeamIsInOfflineMode", 1)
                    Else
                        m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, _
                          "PersIsInOfflineMode", 1)
                    End If

                    ' Hiding the form ends ShowDialog, and ResolvePath then writes the offline
                    ' flag again from rdbOffline.Checked.
                    Me.Hide()
                End If
            Catch oException As Exception
                Utils.ExceptionMessage("Exception while moving to the offline mode.", oException)
            End Try
        End If
    End Sub

    Private Sub FCodeDbPathInit_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing the window runs the same logic as OK only when the offline option is checked,
        ' since browsing or creating must not start again once the dialog is dismissed.
        If rdbOffline.Checked Then
            ' cmdOK_Click reads neither sender nor e, so passing Nothing for both is harmless.
            cmdOK_Click(Nothing, Nothing)
        End If
    End Sub
End Class
