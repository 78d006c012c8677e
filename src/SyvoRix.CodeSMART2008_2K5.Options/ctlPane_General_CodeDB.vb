''' <summary>
''' Options pane for pointing the Personal.mdb and Team.mdb databases at other folders, choosing
''' whether the DAO engine is private, and entering a special database login. InitOptions loads the
''' stored settings from g_oAppSettings_HKCU into the controls. It then checks each folder by
''' opening its .mdb through g_oWorkspace and records the starting paths. SaveOptions later writes
''' the controls back, but stores a database path only when its status label reports a valid file
''' and the path has changed. m_bCanRaise stays False during InitOptions, so the change handlers do
''' not raise RestartInfoChanged while the controls are being filled, and hints reach the host
''' through ShowHint either at once on focus or after a 500 ms timer on mouse movement.
''' </summary>
Friend Class ctlPane_General_CodeDB

    ''' <summary>
    ''' Carries hint text for the host to display; the Enter handlers raise it directly and the
    ''' delayed-hint timer raises it for mouse movement.
    ''' </summary>
    Event ShowHint(ByVal HintMsg As String)
    ''' <summary>
    ''' NeedRestart is True when a pending choice differs from what is stored in the settings and
    ''' False once it matches again; it is raised only after InitOptions has finished.
    ''' </summary>
    Event RestartInfoChanged(ByVal NeedRestart As Boolean)

    ''' <summary>
    ''' These status texts also act as state: SaveOptions stores a path only when the status label
    ''' equals the matching S_YESFILE constant exactly, so any wording change must stay consistent
    ''' across the validators and SaveOptions.
    ''' </summary>
    Const S_NOFILE_PERS As String = "Status: This folder does not contain a 'Personal.mdb' file."
    Const S_YESFILE_PERS As String = "Status: This folder contains a 'Personal.mdb' file."
    Const S_WRONGFILE_PERS As String = "Status: The 'Personal.mdb' file does not have the required format."

    Const S_NOFILE_TEAM As String = "Status: This folder does not contain a 'Team.mdb' file."
    Const S_YESFILE_TEAM As String = "Status: This folder contains a 'Team.mdb' file."
    Const S_WRONGFILE_TEAM As String = "Status: The 'Team.mdb' file does not have the required format."

    ''' <summary>
    ''' Settings section for the database values; the private DBEngine flag is read and written
    ''' under "Settings" instead.
    ''' </summary>
    Const S_REG_KEY As String = "Databases"

    Public sCodeDbPath As String = ""
    Public fSpecialDbLogin As Boolean
    Public sDbLoginUsername As String = ""
    Public sDbPassword As String = ""

    ''' <summary>
    ''' Lower-cased path labels captured at the end of InitOptions; SaveOptions compares against
    ''' them case-insensitively, so "C:\Db\" against a captured "c:\db\" counts as unchanged and is
    ''' not rewritten.
    ''' </summary>
    Dim m_sDB1 As String = ""
    Dim m_sDB2 As String = ""
    ''' <summary>
    ''' Set to True by SaveOptions when either database path is written; nothing in this class sets
    ''' it back to False.
    ''' </summary>
    Dim m_bDatabasesModified As Boolean
    ''' <summary>
    ''' False while InitOptions fills the controls, so the CheckedChanged and TextChanged handlers
    ''' fired by those assignments return early.
    ''' </summary>
    Dim m_bCanRaise As Boolean

    Public ReadOnly Property DatabasesModified() As Boolean
        Get
            Return m_bDatabasesModified
        End Get
    End Property

    ''' <summary>
    ''' Both path labels fall back to the same default folder, MyCsDocsFolder followed by
    ''' "Databases\", when no path is stored.
    ''' </summary>
    Public Sub InitOptions()

        Dim sMyDbFolder As String = ""
        Dim sPath As String = ""
        Dim sPath2 As String = ""
        Dim o_HKCU As CyvaTor.CAppSettings
        Dim oSuppGlobalNet As CyvaTor.CSuppGlobal

        ' Set back to True only as the last step, after the starting paths have been captured.
        m_bCanRaise = False

        ' STEP 1: If my documents folder is not set, then use the default
        oSuppGlobalNet = New CyvaTor.CSuppGlobal
        sMyDbFolder = oSuppGlobalNet.MyCsDocsFolder & "Databases" & "\"
        oSuppGlobalNet = Nothing

        ' STEP 2: Check to see if the user or the admin specified a 
        ' different location for the "Personal.mdb" file.
        sPath = sMyDbFolder
        o_HKCU = g_oAppSettings_HKCU
        ' A stored value gets a trailing backslash, so "D:\Data" becomes "D:\Data\", the same form
        ' the browse handlers produce; an empty or blank value leaves the default folder in the
        ' label.
        sPath2 = CStr(o_HKCU.GetSetting(S_REG_KEY, "PersonalDbPath", "")).Trim
        If sPath2.Length > 0 Then
            If Not sPath2.EndsWith("\") Then
                sPath2 &= "\"
            End If
        End If
        If sPath2.Length > 0 Then
            lblLabelPathPersonal.Text = sPath2
        Else
            lblLabelPathPersonal.Text = sPath
        End If
        ' Reads lblLabelPathPersonal, so it must run after the label is set; the status label it
        ' sets is what SaveOptions later checks.
        ValidatePers()

        ' STEP 3: Check to see if the user or the admin specified a 
        ' different location for the "Team.mdb" file.
        sPath2 = ""
        sPath2 = CStr(o_HKCU.GetSetting(S_REG_KEY, "TeamDbPath", "")).Trim
        If sPath2.Length > 0 Then
            If Not sPath2.EndsWith("\") Then
                sPath2 &= "\"
            End If
        End If
        If sPath2.Length > 0 Then
            lblLabelPathTeam.Text = sPath2
        Else
            lblLabelPathTeam.Text = sPath
        End If
        ValidateTeam()

        ' STEP 4: Initialize the other checkboxes.
        chkDontUsePrivateDBEngine.Checked = CInt(o_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0)) <> 0
        chkUseSpecialLoginIdentification.Checked = CInt(o_HKCU.GetSetting(S_REG_KEY, "UseSpecialLogin", 0)) <> 0
        txtUserName.Text = CStr(o_HKCU.GetSetting(S_REG_KEY, "DbUsername", "")).Trim
        txtPassword.Text = CStr(o_HKCU.GetSetting(S_REG_KEY, "DbPassword", "")).Trim

        ' STEP 5: Initialize the other visible properties
        txtUserName.Enabled = chkUseSpecialLoginIdentification.Checked
        txtPassword.Enabled = txtUserName.Enabled

        o_HKCU = Nothing

        ' Taken after both labels are final, so SaveOptions can tell whether the user picked
        ' another folder.
        m_sDB1 = lblLabelPathPersonal.Text.ToLower
        m_sDB2 = lblLabelPathTeam.Text.ToLower

        m_bCanRaise = True
    End Sub

    Public Sub SaveOptions()
        Dim sDBPath As String = ""
        Dim o_HKCU As CyvaTor.CAppSettings

        o_HKCU = g_oAppSettings_HKCU

        ' STEP 1: Save the path used for the Personal.mdb database.
        If lblPersonalDBStatus.Text.Equals(S_YESFILE_PERS) Then
            sDBPath = lblLabelPathPersonal.Text.Trim
            If sDBPath.Length > 0 Then
                If Not sDBPath.ToLower.Equals(m_sDB1) Then
                    m_bDatabasesModified = True
                    ' Written together with a PersonalDbPathSetByUser marker of "Yes"; the saved
                    ' path keeps the trailing backslash added when the label was set.
                    o_HKCU.SaveSetting(S_REG_KEY, "PersonalDbPath", sDBPath)
                    o_HKCU.SaveSetting(S_REG_KEY, "PersonalDbPathSetByUser", "Yes")
                End If
            End If
        End If

        ' STEP 2: Save the path used for the Team.mdb database.
        If lblTeamDBStatus.Text.Equals(S_YESFILE_TEAM) Then
            sDBPath = lblLabelPathTeam.Text.Trim
            If sDBPath.Length > 0 Then
                If Not sDBPath.ToLower.Equals(m_sDB2) Then
                    m_bDatabasesModified = True
                    o_HKCU.SaveSetting(S_REG_KEY, "TeamDbPath", sDBPath)
                    o_HKCU.SaveSetting(S_REG_KEY, "TeamDbPathSetByUser", "Yes")
                End If
            End If
        End If

        ' STEP 3: Save the other settings for the databases.
        o_HKCU.SaveSetting("Settings", "DontUsePrivDBEngine", IIf(chkDontUsePrivateDBEngine.Checked, 1, 0))
        o_HKCU.SaveSetting(S_REG_KEY, "UseSpecialLogin", IIf(chkUseSpecialLoginIdentification.Checked, 1, 0))
        o_HKCU.SaveSetting(S_REG_KEY, "DbUsername", txtUserName.Text.Trim)
        o_HKCU.SaveSetting(S_REG_KEY, "DbPassword", txtPassword.Text.Trim)

        o_HKCU = Nothing

    End Sub


#Region " Events (Form, Controls) "

#Region " METHOD: chkUseSpecialLoginIdentification_Click () "
    ''' <summary>
    ''' Click rather than CheckedChanged, so the Checked assignment in InitOptions does not reach
    ''' this handler.
    ''' </summary>
    Private Sub chkUseSpecialLoginIdentification_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles chkUseSpecialLoginIdentification.Click
        Dim fState As Boolean
        fState = chkUseSpecialLoginIdentification.Checked
        txtUserName.Enabled = fState
        txtPassword.Enabled = fState
        lblUserName.Enabled = fState
        lblPassword.Enabled = fState
    End Sub
#End Region

#Region " METHOD: ValidatePers () "
    ''' <summary>
    ''' Leaves lblPersonalDBStatus in one of three states: no file, wrong format, or present. The
    ''' folder gets a trailing backslash before the file name is appended, so "C:\Db" is tested as
    ''' "C:\Db\Personal.mdb".
    ''' </summary>
    Private Sub ValidatePers()

        Dim sPath As String = ""
        sPath = lblLabelPathPersonal.Text.Trim
        If Not sPath.EndsWith("\") Then
            sPath &= "\"
        End If

        If IO.File.Exists(sPath & "Personal.mdb") = True Then
            Dim mDbX As DAO.Database = Nothing, mTdf As DAO.TableDef = Nothing

            Try
                mDbX = g_oWorkspace.OpenDatabase(sPath & "Personal.mdb")
                ' If the Languages table is absent this lookup throws and the empty Catch swallows
                ' it. mTdf then stays Nothing and CheckLanguages is skipped, which gives the
                ' wrong-format status; a failed open ends the same way.
                mTdf = mDbX.TableDefs("Languages")
                CheckLanguages(mDbX)
            Catch
            Finally
                ' The database is closed in every case, including after an error, before the
                ' status is decided from mTdf alone.
                If mDbX IsNot Nothing Then
                    mDbX.Close()
                End If
                mDbX = Nothing
            End Try

            ' mTdf is assigned before CheckLanguages runs, so an error inside CheckLanguages still
            ' reports the file as present.
            If mTdf IsNot Nothing Then
                lblPersonalDBStatus.Text = S_YESFILE_PERS
                lblPersonalDBStatus.ForeColor = System.Drawing.SystemColors.ControlText
            Else
                lblPersonalDBStatus.Text = S_WRONGFILE_PERS
                lblPersonalDBStatus.ForeColor = System.Drawing.Color.Red
            End If
        Else
            lblPersonalDBStatus.Text = S_NOFILE_PERS
            lblPersonalDBStatus.ForeColor = System.Drawing.Color.Red
        End If
    End Sub
#End Region

#Region " METHOD: ValidateTeam () "
    ''' <summary>
    ''' Same three-state check as ValidatePers, for Team.mdb and lblTeamDBStatus.
    ''' </summary>
    Private Sub ValidateTeam()

        Dim sPath As String = ""
        sPath = lblLabelPathTeam.Text.Trim
        If Not sPath.EndsWith("\") Then
            sPath &= "\"
        End If


        If IO.File.Exists(sPath & "Team.mdb") = True Then

            Dim mDbX As DAO.Database = Nothing, mTdf As DAO.TableDef = Nothing

            Try
                mDbX = g_oWorkspace.OpenDatabase(sPath & "Team.mdb")
                mTdf = mDbX.TableDefs("Languages")
                CheckLanguages(mDbX)
            Catch
            Finally
                If mDbX IsNot Nothing Then
                    mDbX.Close()
                End If
                mDbX = Nothing
            End Try

            If mTdf IsNot Nothing Then
                lblTeamDBStatus.Text = S_YESFILE_TEAM
                lblTeamDBStatus.ForeColor = System.Drawing.SystemColors.ControlText
            Else
                lblTeamDBStatus.Text = S_WRONGFILE_TEAM
                lblTeamDBStatus.ForeColor = System.Drawing.Color.Red
            End If
        Else
            lblTeamDBStatus.Text = S_NOFILE_TEAM
            lblTeamDBStatus.ForeColor = System.Drawing.Color.Red
        End If
    End Sub
#End Region

#Region " METHOD: CheckLanguages () "
    ''' <summary>
    ''' Ensures the Languages table of dbX has a "Visual C++" row and adds one when none is found;
    ''' it does nothing unless g_oDbServer.InsureDbOpened(False) returns True.
    ''' </summary>
    Private Sub CheckLanguages(ByVal dbX As DAO.Database)
        Dim fExists As Boolean
        Dim sValue As String = ""
        Dim mRs As DAO.Recordset

        If g_oDbServer.InsureDbOpened(False) Then
            mRs = dbX.OpenRecordset("Languages", DAO.RecordsetTypeEnum.dbOpenTable)

            If mRs IsNot Nothing Then
                fExists = False
                With mRs
                    ' Scans every row, trimming and lower-casing each name, so " VISUAL C++ "
                    ' counts as present; rows with a null Name are skipped.
                    Do While Not .EOF
                        If Not IsDBNull(.Fields("Name").Value) Then
                            sValue = CStr(.Fields("Name").Value)
                            If sValue.Trim.ToLower.Equals("visual c++") Then fExists = True
                        End If
                        .MoveNext()
                    Loop

                    If Not fExists Then
                        ' If the language isn't already present in the list,
                        ' then quietly try to insert it.
                        On Error Resume Next
                        .MoveFirst()
                        .MoveLast()
                        .AddNew()
                        .Fields("Name").Value = "Visual C++"
                        .Fields("LangType").Value = 3
                        .Update()
                    End If
                End With
                mRs.Close()
                mRs = Nothing
            End If
        End If
    End Sub
#End Region

#Region " METHOD: chkDontUsePrivateDBEngine_Enter () "
    Private Sub chkDontUsePrivateDBEngine_Enter(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles chkDontUsePrivateDBEngine.Enter
        ' Focus entering the checkbox shows its hint immediately, without the timer delay.
        RaiseEvent ShowHint(sHintchkDontUsePrivateDBEngine)
    End Sub
#End Region

#Region " METHOD: chkDontUsePrivateDBEngine_CheckedChanged () "
    Private Sub chkDontUsePrivateDBEngine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles chkDontUsePrivateDBEngine.CheckedChanged
        On Error Resume Next

        ' Setting Checked from InitOptions lands here; returning keeps the host from being told a
        ' restart is needed for the stored value itself.
        If Not m_bCanRaise Then
            Exit Sub
        End If

        Dim fDontUseSpyEngine As Boolean = chkDontUsePrivateDBEngine.Checked
        Dim fDoesNotMatch As Boolean

        ' Compares the box with the stored flag. For a stored 0 with the box checked, True <>
        ' False gives RestartInfoChanged(True); unchecking again gives False.
        fDoesNotMatch = fDontUseSpyEngine <> (CInt(g_oAppSettings_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0)) <> 0)

        If fDoesNotMatch Then
            RaiseEvent RestartInfoChanged(True)
        Else
            RaiseEvent RestartInfoChanged(False)
        End If

    End Sub
#End Region

#Region " METHOD: llbDbPathPers_Click () "
    ''' <summary>
    ''' Only file-system folders can be picked; Cancel or an empty selection leaves the label
    ''' unchanged.
    ''' </summary>
    Private Sub llbDbPathPers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles llbDbPathPers.Click
        Dim oControl As CyvaTor.CBrowseForFolderEx
        Dim sPath As String = ""

        Try
            oControl = New CyvaTor.CBrowseForFolderEx
            With oControl
                .InitialPath = lblLabelPathPersonal.Text
                ' ParentForm must be set; when the pane is not on a form this throws, and the
                ' Catch below reports it through ExceptionMessage.
                .HWndOwner = ParentForm.Handle.ToInt32
                .DialogTitle = "Please select below the location of the 'Personal.mdb' database"
                .Flags = CyvaTor.EBrowseForFolderFlags.eBrowseForFolderFlag_ReturnOnlyFSDirs
                If .Browse Then
                    sPath = .SelectedPath.Trim
                    If sPath.Length > 0 Then
                        If Not sPath.EndsWith("\") Then
                            sPath &= "\"
                        End If
                        lblLabelPathPersonal.Text = sPath
                        ' Revalidating right away updates the status label that SaveOptions relies
                        ' on when deciding whether to store the new path.
                        ValidatePers()
                    End If
                End If
            End With
        Catch ex As Exception
            SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while locating the 'Personal.mdb' database file.", ex)
        End Try

        oControl = Nothing
    End Sub
#End Region

#Region " METHOD: llbDbPathTeam_Click () "
    ''' <summary>
    ''' Team.mdb counterpart of llbDbPathPers_Click, updating lblLabelPathTeam and revalidating it.
    ''' </summary>
    Private Sub llbDbPathTeam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles llbDbPathTeam.Click

        Dim oControl As CyvaTor.CBrowseForFolderEx
        Dim sPath As String = ""

        Try
            oControl = New CyvaTor.CBrowseForFolderEx
            With oControl
                .InitialPath = lblLabelPathTeam.Text
                .HWndOwner = ParentForm.Handle.ToInt32
                .DialogTitle = "Please select below the location of the 'Team.mdb' database"
                .Flags = CyvaTor.EBrowseForFolderFlags.eBrowseForFolderFlag_ReturnOnlyFSDirs
                If .Browse Then
                    sPath = .SelectedPath
                    If sPath.Length > 0 Then
                        If Not sPath.EndsWith("\") Then
                            sPath &= "\"
                        End If
                        lblLabelPathTeam.Text = sPath
                        ValidateTeam()
                    End If
                End If
            End With
        Catch ex As Exception
            SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while locating the 'Team.mdb' database file.", ex)
        End Try

        oControl = Nothing

    End Sub
#End Region

#Region " METHOD: llbDbPathPers_Enter () "
    Private Sub llbDbPathPers_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbDbPathPers.Enter
        ' Same immediate hint as the checkbox's Enter handler, for the Personal.mdb link.
        RaiseEvent ShowHint(sHintllbDbPathPers)
    End Sub
#End Region

#Region " METHOD: llbDbPathTeam_Enter () "
    Private Sub llbDbPathTeam_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbDbPathTeam.Enter
        ' Same immediate hint as the checkbox's Enter handler, for the Team.mdb link.
        RaiseEvent ShowHint(sHintllbDbPathTeam)
    End Sub
#End Region

#Region " METHOD: lblTeamDBPath_TextChanged () "
    Private Sub lblTeamDBPath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles lblTeamDBPath.TextChanged
        On Error Resume Next
        ' A static local in an instance method, kept per pane instance; it makes the event fire
        ' once per transition rather than on every text change.
        Static fRaised As Boolean

        If Not m_bCanRaise Then
            Exit Sub
        End If

        Dim sMyDbFolder As String = ""
        Dim sPath2 As String = ""

        Dim oSuppGlobalNet As CyvaTor.CSuppGlobal

        ' STEP 1: If my documents folder is not set, then use the default
        oSuppGlobalNet = New CyvaTor.CSuppGlobal
        sMyDbFolder = oSuppGlobalNet.MyCsDocsFolder & "Databases" & "\"
        oSuppGlobalNet = Nothing

        ' STEP 2: Check to see if the user or the admin specified a different location.
        sPath2 = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "TeamDbPath", sMyDbFolder)).Trim
        If Not sPath2.EndsWith("\") Then
            sPath2 &= "\"
        End If

        ' Example: stored "C:\Db" becomes "C:\Db\". A label of "D:\X\" raises True once, a further
        ' change to "E:\" raises nothing, and a return to "C:\Db\" raises False once.
        If lblLabelPathTeam.Text = sPath2 Then
            If fRaised Then
                RaiseEvent RestartInfoChanged(False)
                fRaised = False
            End If
            Exit Sub
        End If

        If Not fRaised Then
            RaiseEvent RestartInfoChanged(True)
            fRaised = True
        End If

    End Sub
#End Region

#Region " METHOD: lblTeamDBPath_Validating () "
    Private Sub lblTeamDBPath_Validating(ByVal sender As Object, _
                                         ByVal e As System.ComponentModel.CancelEventArgs) _
    Handles lblTeamDBPath.Validating
        Try
            ' Errors are swallowed and e.Cancel is never set, so focus can always leave the
            ' control.
            ValidateTeam()
        Catch
        End Try
    End Sub
#End Region

#Region " METHOD: lblPersonalDbPath_TextChanged () "
    Private Sub lblPersonalDbPath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
Handles lblPersonalDbPath.TextChanged
        On Error Resume Next
        ' Per-instance transition flag, separate from the Team handler's flag, so each database
        ' path tracks its own restart state.
        Static fRaised As Boolean

        If Not m_bCanRaise Then
            Exit Sub
        End If

        Dim sMyDbFolder As String = ""
        Dim sPath2 As String = ""

        Dim oSuppGlobalNet As CyvaTor.CSuppGlobal

        ' STEP 1: If my documents folder is not set, then use the default
        oSuppGlobalNet = New CyvaTor.CSuppGlobal
        sMyDbFolder = oSuppGlobalNet.MyCsDocsFolder & "Databases" & "\"
        oSuppGlobalNet = Nothing

        ' STEP 2: Check to see if the user or the admin specified a different location.
        sPath2 = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "PersonalDbPath", sMyDbFolder)).Trim
        If Not sPath2.EndsWith("\") Then
            sPath2 &= "\"
        End If

        If lblLabelPathPersonal.Text = sPath2 Then
            If fRaised Then
                RaiseEvent RestartInfoChanged(False)
                fRaised = False
            End If
            Exit Sub
        End If

        If Not fRaised Then
            RaiseEvent RestartInfoChanged(True)
            fRaised = True
        End If

    End Sub
#End Region

#Region " METHOD: lblPersonalDbPath_Validating () "
    Private Sub lblPersonalDbPath_Validating(ByVal sender As Object, _
                                         ByVal e As System.ComponentModel.CancelEventArgs) _
    Handles lblPersonalDbPath.Validating
        Try
            ' Same as the Team handler: errors are swallowed and focus is never held.
            ValidatePers()
        Catch
        End Try
    End Sub
#End Region


#End Region

#Region " Form/Controls Tooltips "

    ''' <summary>
    ''' Created on the first SetDelayedHint and restarted on each new hint, so it fires 500 ms after
    ''' the last change of hint.
    ''' </summary>
    Dim WithEvents oTmrDelayedHint As Timers.Timer

    ''' <summary>
    ''' Nothing until the first SetDelayedHint call; after that it holds the pending text, where ""
    ''' stands for the default message.
    ''' </summary>
    Private sDelayedHint As String

#Region " These variables hold the hints displayed in the status bar "

    Dim sHintchkDontUsePrivateDBEngine As String
    Dim sHintllbDbPathPers As String
    Dim sHintllbDbPathTeam As String

#End Region

#Region " METHOD: SetHintVariables () "
    ''' <summary>
    ''' Must run before the Enter and MouseMove handlers read these fields; Me_Load calls it first
    ''' for that reason.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintchkDontUsePrivateDBEngine = "Use this option to specify whether the DAO DBEngine object used by CodeSMART should be private (PrivDBEngine) or not."
        sHintllbDbPathPers = "Click to open a dialog that allows you to choose between several Personal.mdb database files."
        sHintllbDbPathTeam = "Click to open a dialog that allows you to choose between several Team.mdb database files."
    End Sub
#End Region

#Region " METHOD: chkDontUsePrivateDBEngine_MouseMove () "
    Private Sub chkDontUsePrivateDBEngine_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkDontUsePrivateDBEngine.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkDontUsePrivateDBEngine)
    End Sub
#End Region

#Region " METHOD: llbDbPathPers_MouseMove () "
    Private Sub llbDbPathPers_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbDbPathPers.MouseMove
        SetDelayedHint(e.X, e.Y, sHintllbDbPathPers)
    End Sub
#End Region

#Region " METHOD: llbDbPathTeam_MouseMove () "
    Private Sub llbDbPathTeam_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbDbPathTeam.MouseMove
        SetDelayedHint(e.X, e.Y, sHintllbDbPathTeam)
    End Sub
#End Region

#Region " SUB: ClearDescription() "
    ''' <summary>
    ''' Passing "" makes the timer show the default message.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub
#End Region

#Region " SUB: SetDelayedHint() "
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' ShowDescription is always evaluated first and records the position as a side effect. In
        ' Visual Basic, "" = Nothing is True, so the first Load call passes only because
        ' ShowDescription returns True for (-1, -1).
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub
        ' A repeat of the pending hint returns here even from a new position, so moving within one
        ' control does not keep restarting the timer.
        If sDelayedHint IsNot Nothing AndAlso sHint = sDelayedHint Then Exit Sub

        sDelayedHint = sHint

        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New System.Timers.Timer
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
        End If

        ' Stop then Start resets the 500 ms countdown, so only the most recent hint is shown.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
    End Sub
#End Region

#Region " EVENT: oTmrDelayedHint_Elapsed () "
    ''' <summary>
    ''' The timer's SynchronizingObject is the pane, so Elapsed and its ShowHint handlers run on
    ''' the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        ' Stopping makes the timer one-shot; it runs again only when SetDelayedHint restarts it.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub
#End Region

#Region " FUNCTION: ShowDescription () "
    ''' <summary>
    ''' Static iX and iY start at 0 and persist across calls. (-1, -1) returns True without updating
    ''' them; any other position returns False only when it equals the last one stored.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iX As Integer, iY As Integer

        If X = -1 And Y = -1 Then
            Return True
        Else
            ' Example: the first call at (5, 7) returns True and stores the point, and a second
            ' call at (5, 7) returns False. A first call at (0, 0) already returns False because
            ' the statics start at zero.
            If iX = X And iY = Y Then
                Return False
            Else
                iX = X
                iY = Y
                Return True
            End If
        End If
    End Function
#End Region

#Region " EVENT: Me_MouseMove () "
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Moving over the pane background, outside any hinted control, sets the pending hint to
        ' "", so the default message appears after the delay.
        ClearDescription(e.X, e.Y)
    End Sub
#End Region

#Region " EVENT: Me_Load () "
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ' Passing (-1, -1) makes ShowDescription return True. sDelayedHint is still Nothing, so it
        ' is set to "" and the timer starts, and the default message appears 500 ms after loading.
        ClearDescription(-1, -1)
    End Sub
#End Region

#End Region

End Class
