Imports DraraRen

Public Class FCodeDbPathInit
  Private Const S_REG_KEY As String = "Databases\Offline"
  Private Const S_PERSONAL_TITLE As String = "CodeSMART could not find the 'Personal.mdb' database."
  Private Const S_TEAM_TITLE As String = "CodeSMART could not find the 'Team.mdb' database."
  Private Const S_PERSONAL_RESOLUTION As String = "&Browse for an existing 'Personal.mdb' database"
  Private Const S_TEAM_RESOLUTION As String = "&Browse for an existing 'Team.mdb' database"
  Private m_oAppSettings_HKCU As CAppSettings
  Private m_sStartPath As String = ""                 'The 'standard' path.
  Private m_bUseTeam As Boolean   'Do we look for the Team DB or the Personal DB?
  Private m_sDbPath As String = ""                'Final database path.
  Private m_bIsInOfflineMode As Boolean       'Is CodeSMART operating from the offline files?
  '
  Public Sub Init(ByVal AppSettings_HKCUObject As CAppSettings)
    ' Init must run before ResolvePath, which reads and writes settings through this object.
    m_oAppSettings_HKCU = AppSettings_HKCUObject
    m_bIsInOfflineMode = False        'The default is the standard database.
  End Sub
  '
  Public Function ResolvePath(ByVal StartPath As String, ByVal IsTeamDb As Boolean) As String
    m_bUseTeam = IsTeamDb                               'Save that for later use.
    m_sStartPath = StartPath                        'Save is for later user.
    ' StartPath must not be Nothing.
    If StartPath.Length = 0 Then                        'Was a path submitted?
      'No.
      lblPath.Text = "<No path currently specified>" 'Display an empty path in the form.
    Else                                                'A path was submitted.
      lblPath.Text = StartPath               'Display the submitted path in the form.
    End If
    lblLabel1.Text = CStr(IIf(m_bUseTeam, S_TEAM_TITLE, S_PERSONAL_TITLE))   'Explicit.
    rdbBrowse.Text = CStr(IIf(m_bUseTeam, S_TEAM_RESOLUTION, S_PERSONAL_RESOLUTION))   'Explicit.
    Dim bDb_IsInOfflineMode As Boolean
    If m_bUseTeam Then
      bDb_IsInOfflineMode = CBool(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "TeamIsInOfflineMode", 0))
    Else
      bDb_IsInOfflineMode = CBool(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "PersIsInOfflineMode", 0))
    End If
    'Correct the RadioButton state if the link with the database is off.
    If bDb_IsInOfflineMode Then
      'There's no link with the database.
      rdbOffline.Text &= " (offline file not available)."
      rdbOffline.Enabled = False
    Else
      'There's no valid link with the database. Disable the "Work offline" option if there're no offline DBs.
      If Not AreOfflineDBsOK(Not m_bUseTeam) Then
        rdbOffline.Enabled = False
        rdbOffline.Text &= " (offline file not available)"
      End If
    End If
    Me.ShowDialog()                                 'Show the form modally.
    If m_sDbPath.Length > 0 Then
      ' Stored paths always end with a backslash.
      If Not m_sDbPath.EndsWith("\") Then m_sDbPath &= "\"
      ' An offline choice does not overwrite the stored database path. The offline folder lives
      ' separately under OfflineDBPath.
      If Not rdbOffline.Checked Then
        If m_bUseTeam Then
          m_oAppSettings_HKCU.SaveSetting("Databases", "TeamDbPath", CObj(m_sDbPath))
          m_oAppSettings_HKCU.SaveSetting("Databases", "TeamDbPathSetByUser", "Yes")
        Else
          m_oAppSettings_HKCU.SaveSetting("Databases", "PersonalDbPath", CObj(m_sDbPath))
          m_oAppSettings_HKCU.SaveSetting("Databases", "PersonalDbPathSetByUser", "Yes")
        End If
      End If
    End If
    'Save link status.
    If m_bUseTeam Then
      ' The flag is 1 only when a path came back and offline was chosen, so closing without a path
      ' clears it.
      m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "TeamIsInOfflineMode", IIf(m_sDbPath.Length > 0 And rdbOffline.Checked, 1, 0))
    Else
      m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "PersIsInOfflineMode", IIf(m_sDbPath.Length > 0 And rdbOffline.Checked, 1, 0))
    End If
    Return m_sDbPath
  End Function
  '
  Public ReadOnly Property IsInOfflineMode() As Boolean
    Get
      ' This is true only after the offline option was taken on the last OK.
      Return m_bIsInOfflineMode
    End Get
  End Property
  '
  Private Function AreOfflineDBsOK(ByVal LookForPersonalDB As Boolean) As Boolean
    Dim sDbPath As String = ""   'Database path to look for.
    Dim sFullDbName As String = ""
    '
    sDbPath = CStr(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "OfflineDBPath", ""))
    If Not sDbPath.EndsWith("\") Then sDbPath &= "\"
    If LookForPersonalDB Then sFullDbName = sDbPath & "Personal.mdb" _
    Else sFullDbName = sDbPath & "Team.mdb"
    Try
      ' Any error while checking counts as a missing file.
      Return IO.File.Exists(sFullDbName)
    Catch
      Return False
    End Try
  End Function
  '
  Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
    ' Each click starts again from the start path. In the create branch a cancelled folder dialog
    ' leaves this value in place, so the database is created at the start path.
    m_sDbPath = m_sStartPath                    'Assume that the path won't change.
    If rdbBrowse.Checked Then
      'The user has chosen to browse for a database.
      Try
        m_bIsInOfflineMode = False
        With New OpenFileDialog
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
          If .ShowDialog = System.Windows.Forms.DialogResult.OK Then   'Let's go find anything worthwhile.
            m_sDbPath = .FileName
            If m_bUseTeam Then
              ' Only a file with the expected name counts, and only its folder is kept, e.g.
              ' "C:\Db\Team.mdb" gives "C:\Db\". Any other file clears the path, so the dialog
              ' stays open.
              If Not m_sDbPath.ToLower.EndsWith("team.mdb") Then m_sDbPath = "" _
              Else m_sDbPath = m_sDbPath.Substring(0, m_sDbPath.LastIndexOf("\") + 1)
            Else
              If Not m_sDbPath.ToLower.EndsWith("personal.mdb") Then m_sDbPath = "" _
              Else m_sDbPath = m_sDbPath.Substring(0, m_sDbPath.LastIndexOf("\") + 1)
            End If
          Else
            m_sDbPath = ""
          End If
        End With
        If m_sDbPath.Trim.Length > 0 Then
          If m_bUseTeam Then
            m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "TeamIsInOfflineMode", 0)
          Else
            m_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "PersIsInOfflineMode", 0)
          End If
          ' Hide ends the modal ShowDialog in ResolvePath. Exit Sub skips the rest, so an empty
          ' path keeps the dialog open for another try.
          Me.Hide()
          Exit Sub
        End If
      Catch ex As Exception
        Utils.ExceptionMessage("Exception while browsing for database.", ex)
      End Try
    ElseIf rdbCreate.Checked Then
      'The user has chosen to create a database at the startup path.
      Try
        m_bIsInOfflineMode = False
        With New CBrowseForFolderEx
          .InitialPath = m_sStartPath
          .HWndOwner = Me.Handle.ToInt32
          If m_bUseTeam Then
            .DialogTitle = "CodeSMART - Select the location of the new Team.mdb file"
          Else
            .DialogTitle = "CodeSMART - Select the location of the new Personal.mdb file"
          End If
          .Flags = EBrowseForFolderFlags.eBrowseForFolderFlag_UseNewUI
          If .Browse Then m_sDbPath = .SelectedPath.Trim
        End With
        If m_sDbPath.Trim.Length > 0 Then
          'We have all we need to create the database.
          Dim sAppPath As String = CStr(m_oAppSettings_HKCU.GetSetting("Settings", "AppPath", ""))
          If sAppPath.Length = 0 Then
            sAppPath = Me.GetType.Assembly.Location
            ' This drops the file name and leaves no trailing backslash, e.g. "C:\App\X.dll" gives
            ' "C:\App".
            sAppPath = sAppPath.Substring(0, sAppPath.LastIndexOf("\"))
          End If
          If Utils.CreateDatabaseFromDtd(m_bUseTeam, sAppPath, m_sDbPath) Then
            Me.Hide()
            Exit Sub
          End If
          m_sDbPath = ""
        End If
      Catch ex As Exception
        Utils.ExceptionMessage("Exception while creating a new database.", ex)
      End Try
    ElseIf rdbOffline.Checked Then
      'Find the database stored in the registry.
      Try
        m_bIsInOfflineMode = True
        m_sDbPath = CStr(m_oAppSettings_HKCU.GetSetting(S_REG_KEY, "OfflineDBPath", ""))
        If Not m_sDbPath.EndsWith("\") Then m_sDbPath &= "\"
        If m_sDbPath.Trim.Length > 0 Then
          'Link is OK. Save this information.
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
  '
  Private Overloads Sub FCodeDbPathInit_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    ' Closing the window runs the same logic as OK only when the offline option is checked, since
    ' browsing or creating must not start again once the dialog is dismissed. The close is not
    ' cancelled, so whatever m_sDbPath holds afterwards is what ResolvePath returns.
    If rdbOffline.Checked Then
      cmdOK_Click(Nothing, Nothing)
    End If
  End Sub
End Class
