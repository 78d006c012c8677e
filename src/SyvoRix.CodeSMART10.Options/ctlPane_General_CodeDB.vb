' Options pane where the user picks the folders holding 'Personal.mdb' and 'Team.mdb', chooses
' whether CodeSMART uses a private DAO engine, and enters an optional database login. InitOptions
' reads the stored settings into the controls and validates each folder. It does so by opening the
' file through the shared DAO workspace and looking for a 'Languages' table. SaveOptions writes
' the controls back, but stores a path only if it validated and differs from the loaded one.
' Changes against the stored values raise RestartInfoChanged, and hover hints reach the host
' through ShowHint after a 500 ms timer delay.
Imports DraraRen


Friend Class ctlPane_General_CodeDB

#Region " Declarations "
  ''' <summary>
  ''' SaveOptions decides whether a path validated by comparing the status label text with these
  ''' exact constants, so the text shown and the text compared must stay identical.
  ''' </summary>
  Private Const S_NOFILE_PERS As String = _
  "Status: This folder does not contain a 'Personal.mdb' file."          ' do not translate

  Private Const S_YESFILE_PERS As String = _
  "Status: This folder contains a 'Personal.mdb' file."                  ' do not translate

  Private Const S_WRONGFILE_PERS As String = _
  "Status: The 'Personal.mdb' file does not have the required format."  ' do not translate

  Private Const S_NOFILE_TEAM As String = _
  "Status: This folder does not contain a 'Team.mdb' file."           ' do not translate

  Private Const S_YESFILE_TEAM As String = _
  "Status: This folder contains a 'Team.mdb' file."                   ' do not translate

  Private Const S_WRONGFILE_TEAM As String = _
  "Status: The 'Team.mdb' file does not have the required format."   ' do not translate

  ''' <summary>
  ''' Settings section that holds the database paths and the login values; the private-engine flag
  ''' lives in the "Settings" section instead.
  ''' </summary>
  Private Const S_REG_KEY As String = "Databases"
#End Region

#Region " Declarations "
  ''' <summary>
  ''' Lower-cased paths captured at the end of InitOptions; SaveOptions compares against them
  ''' case-insensitively to skip unchanged folders.
  ''' </summary>
  Private m_sDB1 As String = ""
  Private m_sDB2 As String = ""
  ''' <summary>
  ''' Set by SaveOptions when at least one database path is written, and never cleared in this
  ''' class.
  ''' </summary>
  Private m_bDatabasesModified As Boolean
  ''' <summary>
  ''' False while InitOptions fills the controls, so change handlers fired by that loading raise no
  ''' RestartInfoChanged events.
  ''' </summary>
  Private m_bCanRaise As Boolean
#End Region

#Region " Properties "
  ' Declared public so that the settings can be shared with the Enterprise modules.
  ' So, when adding a new Professional feature make sure you carefully examine and use
  ' existing Public fields in the Enterprise edition instead of declaring new ones.

  Public sCodeDbPath As String = ""
  Public fSpecialDbLogin As Boolean
  Public sDbLoginUsername As String = ""
  Public sDbPassword As String = ""
#End Region

#Region " Events "
  ''' <summary>
  ''' Raised immediately when a control gains focus, and after the timer delay when the mouse moves
  ''' over a control or the pane.
  ''' </summary>
  Public Event ShowHint(ByVal HintMsg As String)
  ''' <summary>
  ''' True means a value now differs from its saved setting and a restart should be announced; False
  ''' withdraws that notice.
  ''' </summary>
  Public Event RestartInfoChanged(ByVal NeedRestart As Boolean)
#End Region


  '=========================================================================
  ' Return DatabasesModified
  '=========================================================================
  Public ReadOnly Property DatabasesModified() As Boolean
    Get
      Return m_bDatabasesModified
    End Get
  End Property

  '=========================================================================
  ' Set all controls according to options stored in the registry
  '=========================================================================
  Public Sub InitOptions()

    Dim sAppPath As String = ""
    Dim sPathPers As String = ""
    Dim sPathTeam As String = ""
    Dim oAppSettings_HKLM As CAppSettings

    m_bCanRaise = False
    ' Default folder shown when no path is stored, for example the documents folder plus
    ' "Databases\".
    sAppPath = New CSuppGlobal().MyCsDocsFolder & "Databases\"
    oAppSettings_HKLM = GlobalTypes.g_oAppSettings_HKCU

    'Load locations of 'Personal.mdb' and 'Team.mdb' databases
    sPathPers = CStr(oAppSettings_HKLM.GetSetting(S_REG_KEY, "PersonalDbPath", "")).Trim
    If sPathPers.Length > 0 Then
      If Not sPathPers.EndsWith("\") Then sPathPers &= "\"
    End If
    If sPathPers.Length > 0 Then
      lblLabelPathPersonal.Text = sPathPers
    Else
      lblLabelPathPersonal.Text = sAppPath
    End If
    ' ValidatePers reads the label, so it must run after the label is set.
    ValidatePers()
    sPathPers = ""

    sPathTeam = CStr(oAppSettings_HKLM.GetSetting(S_REG_KEY, "TeamDbPath", "")).Trim
    If sPathTeam.Length > 0 Then
      If Not sPathTeam.EndsWith("\") Then sPathTeam &= "\"
    End If
    If sPathTeam.Length > 0 Then
      lblLabelPathTeam.Text = sPathTeam
    Else
      lblLabelPathTeam.Text = sAppPath
    End If
    ' Validation sets lblTeamDBStatus, which SaveOptions later checks before storing the team
    ' path.
    ValidateTeam()

    'Prevent PrivateDBEngine creation when more than one instance of CodeSMART is running
    '(login timeout problem in a network environment)
    chkDontUsePrivateDBEngine.Checked = CInt(oAppSettings_HKLM.GetSetting( _
      "Settings", "DontUsePrivDBEngine", 0)) <> 0

    'Special identification Code Databases
    chkUseSpecialLoginIdentification.Checked = CInt(oAppSettings_HKLM.GetSetting( _
      S_REG_KEY, "UseSpecialLogin", 0)) <> 0
    txtUserName.Text = CType(oAppSettings_HKLM.GetSetting( _
      S_REG_KEY, "DbUsername", "" ), String).Trim
    txtPassword.Text = CType(oAppSettings_HKLM.GetSetting( _
      S_REG_KEY, "DbPassword", "" ), String).Trim

    ' The text boxes follow the checkbox state as loaded; the click handler keeps them in step
    ' afterwards.
    txtUserName.Enabled = chkUseSpecialLoginIdentification.Checked
    txtPassword.Enabled = txtUserName.Enabled

    oAppSettings_HKLM = Nothing
    ' Snapshot taken after validation so it reflects exactly what the labels show. Example:
    ' "C:\Data\" is stored as "c:\data\", so later picking "C:\DATA\" counts as unchanged.
    m_sDB1 = lblLabelPathPersonal.Text.ToLower
    m_sDB2 = lblLabelPathTeam.Text.ToLower
    ' From here on, user edits may raise restart notices.
    m_bCanRaise = True
  End Sub

  '=========================================================================
  ' Save options from the controls into the registry
  '=========================================================================
  Public Sub SaveOptions()
    Dim sPath As String = ""

    Dim oAppSettings As CAppSettings = GlobalTypes.g_oAppSettings_HKCU

    ' save database paths
    If lblPersonalDBStatus.Text.Equals(S_YESFILE_PERS) Then
      sPath = lblLabelPathPersonal.Text.Trim
      If sPath.Length > 0 AndAlso Not sPath.ToLower.Equals(m_sDB1) Then
        ' Marks that a database location changed, and flags the path as chosen by the user.
        m_bDatabasesModified = True
        oAppSettings.SaveSetting(S_REG_KEY, "PersonalDbPath", sPath)
        oAppSettings.SaveSetting(S_REG_KEY, "PersonalDbPathSetByUser", "Yes")
      End If
    End If
    If lblTeamDBStatus.Text.Equals(S_YESFILE_TEAM) Then
      sPath = lblLabelPathTeam.Text.Trim
      If sPath.Length > 0 AndAlso Not sPath.ToLower.Equals(m_sDB2) Then
        m_bDatabasesModified = True
        oAppSettings.SaveSetting(S_REG_KEY, "TeamDbPath", sPath)
        oAppSettings.SaveSetting(S_REG_KEY, "TeamDbPathSetByUser", "Yes")
      End If
    End If

    ' The checkboxes are stored as 1 or 0, and the login fields are saved trimmed whether or not
    ' special login is enabled.
    oAppSettings.SaveSetting("Settings", "DontUsePrivDBEngine", IIf(chkDontUsePrivateDBEngine.Checked, 1, 0))

    oAppSettings.SaveSetting(S_REG_KEY, "UseSpecialLogin", IIf(chkUseSpecialLoginIdentification.Checked, 1, 0))

    oAppSettings.SaveSetting(S_REG_KEY, "DbUsername", txtUserName.Text.Trim)
    oAppSettings.SaveSetting(S_REG_KEY, "DbPassword", txtPassword.Text.Trim)

    oAppSettings = Nothing
  End Sub

  '=========================================================================
  ' When enabling login identification for general code databases,
  ' allow user to enter a username and a password
  '=========================================================================
  Private Sub chkUseSpecialLoginIdentification_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseSpecialLoginIdentification.Click
    ' Enables or disables the credential boxes and their labels together with the checkbox.
    Dim fEnableFields As Boolean
    fEnableFields = chkUseSpecialLoginIdentification.Checked

    txtUserName.Enabled = fEnableFields
    txtPassword.Enabled = fEnableFields
    lblUserName.Enabled = fEnableFields
    lblPassword.Enabled = fEnableFields
  End Sub

  '=========================================================================
  ' Validate path of 'Personal.mdb'
  '=========================================================================
  Private Sub ValidatePers()
    ' Appends a backslash when missing so the file name can be concatenated directly.
    Dim sFilePath As String = ""
    sFilePath = lblLabelPathPersonal.Text.Trim
    If Not sFilePath.EndsWith("\") Then sFilePath &= "\"

    ' Three outcomes: no file gives S_NOFILE_PERS; a file whose 'Languages' table can't be reached
    ' gives S_WRONGFILE_PERS; otherwise S_YESFILE_PERS.
    If System.IO.File.Exists(sFilePath & "Personal.mdb") Then
      Dim oDB As DAO.Database = Nothing
      Dim oTDF As DAO.TableDef = Nothing

      Try
        oDB = GlobalTypes.g_oWorkspace.OpenDatabase(sFilePath & "Personal.mdb")
        ' If opening the file or looking up the table throws, oTDF stays Nothing and the file is
        ' reported as wrong format. A failure inside CheckLanguages comes after oTDF is set, so it
        ' still counts as valid.
        oTDF = oDB.TableDefs("Languages")

        Me.CheckLanguages(oDB)

      Catch

      Finally
        ' The database is closed even when a step above failed, so the file is not left open by
        ' validation.
        If oDB IsNot Nothing Then
          oDB.Close()
        End If
        oDB = Nothing
      End Try

      If oTDF IsNot Nothing Then
        Me.lblPersonalDBStatus.Text = S_YESFILE_PERS
        Me.lblPersonalDBStatus.ForeColor = System.Drawing.SystemColors.ControlText

      Else
        Me.lblPersonalDBStatus.Text = S_WRONGFILE_PERS
        Me.lblPersonalDBStatus.ForeColor = System.Drawing.Color.Red
      End If

    Else
      Me.lblPersonalDBStatus.Text = S_NOFILE_PERS
      Me.lblPersonalDBStatus.ForeColor = System.Drawing.Color.Red
    End If
  End Sub

  '=========================================================================
  ' Validate path of 'Team.mdb'
  '=========================================================================
  Private Sub ValidateTeam()
    ' Same checks as ValidatePers, applied to the team folder and 'Team.mdb'.
    Dim sFilePath As String = ""
    sFilePath = lblLabelPathTeam.Text.Trim
    If Not sFilePath.EndsWith("\") Then sFilePath &= "\"

    If System.IO.File.Exists(sFilePath & "Team.mdb") Then
      Dim oDB As DAO.Database = Nothing
      Dim oTDF As DAO.TableDef = Nothing

      Try
        ' Exceptions from opening or from CheckLanguages are swallowed; only whether the
        ' 'Languages' table was reached decides the status.
        oDB = GlobalTypes.g_oWorkspace.OpenDatabase(sFilePath & "Team.mdb")
        oTDF = oDB.TableDefs("Languages")

        Me.CheckLanguages(oDB)
      Catch

      Finally
        If oDB IsNot Nothing Then
          oDB.Close()
        End If
        oDB = Nothing
      End Try

      If oTDF IsNot Nothing Then
        Me.lblTeamDBStatus.Text = S_YESFILE_TEAM
        Me.lblTeamDBStatus.ForeColor = System.Drawing.SystemColors.ControlText
      Else
        Me.lblTeamDBStatus.Text = S_WRONGFILE_TEAM
        Me.lblTeamDBStatus.ForeColor = System.Drawing.Color.Red
      End If
    Else
      Me.lblTeamDBStatus.Text = S_NOFILE_TEAM
      Me.lblTeamDBStatus.ForeColor = System.Drawing.Color.Red
    End If
  End Sub

  ''' <summary>
  ''' Makes sure the 'Languages' table of the given database has a "Visual C++" row. It adds one
  ''' when missing, and does nothing unless the shared database server reports that it is open.
  ''' </summary>
  Private Sub CheckLanguages(ByVal dbX As DAO.Database)
    Dim oRst As DAO.Recordset
    Dim sLangName As String = ""
    If GlobalTypes.g_oDbServer.InsureDbOpened(False) Then

      oRst = dbX.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)

      If oRst Is Nothing = False Then
        Dim bFound As Boolean = False
        With oRst
          ' Scans every row; names are compared trimmed and lower-cased, so " Visual C++ " counts
          ' as found. Null names are skipped.
          Do While .EOF = False
            If IsDBNull(.Fields("Name").Value) = False Then
              sLangName = .Fields("Name").Value
              If sLangName.Trim.ToLower.Equals("visual c++") Then
                bFound = True
              End If
            End If
            .MoveNext()
          Loop

          If Not bFound Then
            ' From here any failure while adding the row is ignored, so a read-only file is left
            ' unchanged without raising an error.
            On Error Resume Next
            .MoveFirst()
            .MoveLast()
            .AddNew()
            ' The new row gets only Name and LangType 3; other fields keep their table defaults.
            .Fields("Name").Value = "Visual C++"
            .Fields("LangType").Value = 3
            .Update(DAO.UpdateCriteriaEnum.dbCriteriaKey, True)
          End If
        End With
        oRst.Close()
      End If
      oRst = Nothing
    End If
  End Sub

  '=========================================================================
  ' Show hint when entering the checkbox
  '=========================================================================
  Private Sub chkDontUsePrivateDBEngine_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDontUsePrivateDBEngine.Enter
    RaiseEvent ShowHint(sHintchkDontUsePrivateDBEngine)
  End Sub

  '=========================================================================
  ' Private DBEngine change checkbox is checked / unchecked
  '=========================================================================
  Private Sub chkDontUsePrivateDBEngine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDontUsePrivateDBEngine.CheckedChanged

    ' Compares the checkbox with the saved setting rather than with its previous state, so
    ' toggling it twice withdraws the restart notice.
    On Error Resume Next
    If Not m_bCanRaise Then Exit Sub
    ' prompt the customer to restart Visual Studio when the settings are saved
    If chkDontUsePrivateDBEngine.Checked = (CInt(GlobalTypes.g_oAppSettings_HKCU.GetSetting( _
      "Settings", "DontUsePrivDBEngine", 0)) <> 0) Then
      RaiseEvent RestartInfoChanged(False)
    Else
      RaiseEvent RestartInfoChanged(True)
    End If
  End Sub

  '=========================================================================
  ' Select path of 'Personal.mdb'
  '=========================================================================
  Private Sub llbDbPathPers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbDbPathPers.Click
    Dim sPath As String = ""

    Try

      Dim oPath As New DraraRen.CBrowseForFolderEx
      oPath.InitialPath = Me.lblLabelPathPersonal.Text
      ' Reading ParentForm.Handle throws if the pane is not on a form; the Catch below reports
      ' that.
      oPath.HWndOwner = Me.ParentForm.Handle.ToInt32
      oPath.DialogTitle = "Please select below the location of the 'Personal.mdb' database"
      oPath.Flags = DraraRen.EBrowseForFolderFlags.eBrowseForFolderFlag_UseNewUI
      ' When Browse returns False or the selected path is empty, the label and status stay as they
      ' were.
      If oPath.Browse() Then

        sPath = oPath.SelectedPath.Trim

        If sPath.Length > 0 Then
          ' The label keeps the trailing backslash, so it matches the form that InitOptions and
          ' the registry comparisons use.
          If Not sPath.EndsWith("\") Then sPath &= "\"

          ' set new path
          lblLabelPathPersonal.Text = sPath
          ' validate
          Me.ValidatePers()
        End If
      End If

      oPath = Nothing

    Catch ex As Exception
      SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception while locating the 'Personal.mdb' database file.", ex)
    End Try
  End Sub

  '=========================================================================
  ' Select path of 'Team.mdb'
  '=========================================================================
  Private Sub llbDbPathTeam_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbDbPathTeam.Click
    Dim sPath As String = ""

    Try

      Dim oPath As New DraraRen.CBrowseForFolderEx
      oPath.InitialPath = Me.lblLabelPathTeam.Text
      oPath.HWndOwner = Me.ParentForm.Handle.ToInt32
      oPath.DialogTitle = "Please select below the location of the 'Team.mdb' database"

      oPath.Flags = DraraRen.EBrowseForFolderFlags.eBrowseForFolderFlag_UseNewUI
      If oPath.Browse() Then

        ' The selected path is used as returned here, without trimming.
        sPath = oPath.SelectedPath

        If sPath.Length > 0 Then
          If Not sPath.EndsWith("\") Then sPath &= "\"

          lblLabelPathTeam.Text = sPath
          ValidateTeam()
        End If
      End If
      oPath = Nothing

    Catch ex As Exception
      SyvoRix.CodeSMART10.Globals.Utils.ExceptionMessage("Exception while locating the 'Team.mdb' database file.", ex)
    End Try
  End Sub

  Private Sub llbDbPathPers_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbDbPathPers.Enter
    RaiseEvent ShowHint(sHintllbDbPathPers)
  End Sub

  Private Sub llbDbPathTeam_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbDbPathTeam.Enter
    RaiseEvent ShowHint(sHintllbDbPathTeam)
  End Sub

  ''' <summary>
  ''' Fires on lblTeamDBPath text changes but compares lblLabelPathTeam's text with the saved team
  ''' path, which defaults to the application folder.
  ''' </summary>
  Private Sub lblTeamDBPath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblTeamDBPath.TextChanged

    On Error Resume Next
    If Not m_bCanRaise Then Exit Sub

    ' Kept across calls so RestartInfoChanged is raised only when the match state flips, not on
    ' every keystroke. Example: first mismatch raises True, further mismatches raise nothing, and
    ' a later match raises False.
    Static bMustShowRestartInfoTeam As Boolean
    Dim sAppPath As String
    Dim sRegistryPath As String = ""
    sAppPath = New CSuppGlobal().MyCsDocsFolder & "Databases\"
    sRegistryPath = CStr(GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "TeamDbPath", sAppPath)).Trim
    If Not sRegistryPath.EndsWith("\") Then
      sRegistryPath &= "\"
    End If

    ' prompt the customer to restart Visual Studio when the settings are saved
    If lblLabelPathTeam.Text = sRegistryPath Then
      If bMustShowRestartInfoTeam Then
        RaiseEvent RestartInfoChanged(False)
        bMustShowRestartInfoTeam = False
      End If
    Else
      If bMustShowRestartInfoTeam = False Then
        RaiseEvent RestartInfoChanged(True)
        bMustShowRestartInfoTeam = True
      End If
    End If
  End Sub

  ''' <summary>
  ''' Revalidates when focus leaves; any error is discarded and e.Cancel is never set, so focus can
  ''' always move on.
  ''' </summary>
  Private Sub lblTeamDBPath_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles lblTeamDBPath.Validating
    Try
      ValidateTeam()
    Catch
    End Try
  End Sub

  ''' <summary>
  ''' Same restart logic as the team handler, for the personal path and its own flag.
  ''' </summary>
  Private Sub lblPersonalDbPath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPersonalDbPath.TextChanged
    On Error Resume Next
    If Not m_bCanRaise Then Exit Sub

    Static bMustShowRestartInfoPers As Boolean
    Dim sAppPath As String
    Dim sRegistryPath As String = ""
    sAppPath = New CSuppGlobal().MyCsDocsFolder & "Databases\"
    sRegistryPath = CType(GlobalTypes.g_oAppSettings_HKCU.GetSetting( _
      S_REG_KEY, "PersonalDbPath", sAppPath), String).Trim
    If Not sRegistryPath.EndsWith("\") Then
      sRegistryPath &= "\"
    End If

    ' prompt the customer to restart Visual Studio when the settings are saved
    If lblLabelPathPersonal.Text = sRegistryPath Then
      If bMustShowRestartInfoPers = True Then
        RaiseEvent RestartInfoChanged(False)
        bMustShowRestartInfoPers = False
      End If
    Else
      If bMustShowRestartInfoPers = False Then
        RaiseEvent RestartInfoChanged(True)
        bMustShowRestartInfoPers = True
      End If
    End If
  End Sub

  ''' <summary>
  ''' Revalidates the personal folder when focus leaves, discarding any error.
  ''' </summary>
  Private Sub lblPersonalDbPath_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles lblPersonalDbPath.Validating
    Try
      ValidatePers()
    Catch
    End Try
  End Sub


#Region "Delayed Hint"

  ''' <summary>
  ''' Created lazily on the first hint request and disposed with the pane.
  ''' </summary>
  Private WithEvents oTmrDelayedHint As System.Timers.Timer
  ''' <summary>
  ''' The hint most recently scheduled; Nothing until the first SetDelayedHint call, and "" means
  ''' the generic prompt.
  ''' </summary>
  Private sDelayedHint As String

  Private sHintchkDontUsePrivateDBEngine As String
  Private sHintllbDbPathPers As String
  Private sHintllbDbPathTeam As String
  ''' <summary>
  ''' Must run before any Enter or MouseMove handler uses these strings, which is why Load calls it
  ''' first.
  ''' </summary>
  Private Sub SetHintVariables()
    sHintchkDontUsePrivateDBEngine = "Use this option to specify whether the DAO DBEngine object used by CodeSMART should be private (PrivDBEngine) or not."
    sHintllbDbPathPers = "Click to open a dialog that allows you to choose between several Personal.mdb database files."
    sHintllbDbPathTeam = "Click to open a dialog that allows you to choose between several Team.mdb database files."
  End Sub

  Private Sub chkDontUsePrivateDBEngine_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkDontUsePrivateDBEngine.MouseMove
    SetDelayedHint(e.X, e.Y, sHintchkDontUsePrivateDBEngine)
  End Sub

  Private Sub llbDbPathPers_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbDbPathPers.MouseMove
    SetDelayedHint(e.X, e.Y, sHintllbDbPathPers)
  End Sub

  Private Sub llbDbPathTeam_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbDbPathTeam.MouseMove
    SetDelayedHint(e.X, e.Y, sHintllbDbPathTeam)
  End Sub


  ''' <summary>
  ''' Schedules the generic prompt, used when the mouse is over the pane itself rather than a
  ''' control.
  ''' </summary>
  Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
    SetDelayedHint(X, Y)
  End Sub

  Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
    ' don't show hints if mouse position and hint have not changed
    If (ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint)) AndAlso Not String.Equals(sHint, sDelayedHint) Then
      sDelayedHint = sHint

      If oTmrDelayedHint Is Nothing Then
        oTmrDelayedHint = New System.Timers.Timer()
        oTmrDelayedHint.Interval = 500
        oTmrDelayedHint.SynchronizingObject = Me
      End If

      ' Stop then Start restarts the 500 ms countdown, so only the last hint requested within that
      ' span is shown.
      oTmrDelayedHint.Stop()
      oTmrDelayedHint.Start()
    End If
  End Sub
  
  ''' <summary>
  ''' The pane is the SynchronizingObject, so this runs on the UI thread. ShowHint handlers reached
  ''' from here run on the UI thread too.
  ''' </summary>
  Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
    On Error Resume Next

    ' Stopped first so each scheduling shows exactly one hint.
    oTmrDelayedHint.Stop()
    ' An empty hint shows the generic prompt instead.
    If sDelayedHint.Length > 0 Then
      RaiseEvent ShowHint(sDelayedHint)
    Else
      RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
    End If
  End Sub
  ''' <summary>
  ''' Last mouse position seen by ShowDescription, starting at 0,0.
  ''' </summary>
  Private iDescriptionX As Integer
  Private iDescriptionY As Integer
  ''' <summary>
  ''' Returns True for -1,-1 without recording it. Otherwise it returns False when the position
  ''' equals the last one, or stores the new position and returns True: calling with 10,5 twice
  ''' gives True, then False.
  ''' </summary>
  Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
    If X = -1 And Y = -1 Then
      ShowDescription = True
    Else
      If iDescriptionX = X And iDescriptionY = Y Then
        ShowDescription = False
      Else
        iDescriptionX = X
        iDescriptionY = Y
        ShowDescription = True
      End If
    End If
  End Function
  ''' <summary>
  ''' Moving over the pane background clears the hint back to the generic prompt after the delay.
  ''' </summary>
  Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    Me.ClearDescription(e.X, e.Y)
  End Sub

#End Region


  Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    On Error Resume Next
    ' Hint strings are filled here, so before Load the Enter handlers would raise ShowHint with
    ' Nothing.
    Me.SetHintVariables()
    ' String.Equals tells Nothing from empty, so while sDelayedHint is still Nothing this call
    ' starts the timer and the generic prompt shows.
    Me.ClearDescription(-1, -1)
  End Sub

  ''' <summary>
  ''' Stops and disposes the timer so no Elapsed event reaches a pane that has been disposed.
  ''' </summary>
  Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    If oTmrDelayedHint IsNot Nothing Then
      oTmrDelayedHint.Stop()
      oTmrDelayedHint.Dispose()
      oTmrDelayedHint = Nothing
    End If
  End Sub

End Class
