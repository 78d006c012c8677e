Option Explicit On 
Option Strict On

Imports System.IO
Imports System.Timers
Imports SolvaRen
Imports AxCsTinyToolsNet2K3
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.CodeSMART2008_2K3.Globals.GlobalTypes
Imports SyvoRix.CodeSMART2008_2K3.Globals.Utils
Imports DAO

Friend Class ctlPane_General_CodeDB

#Region "Private Class Variables"

    Private Const S_NOFILE_PERS As String = "Status: This folder does not contain a 'Personal.mdb' file."
    ''' <summary>
    ''' The status strings also act as state: SaveOptions compares the status label text with
    ''' S_YESFILE_PERS and S_YESFILE_TEAM, so a path is stored only while its label shows exactly
    ''' that text.
    ''' </summary>
    Private Const S_YESFILE_PERS As String = "Status: This folder contains a 'Personal.mdb' file."
    Private Const S_WRONGFILE_PERS As String _
        = "Status: The 'Personal.mdb' file does not have the required format."
    Private Const S_NOFILE_TEAM As String = "Status: This folder does not contain a 'Team.mdb' file."
    Private Const S_YESFILE_TEAM As String = "Status: This folder contains a 'Team.mdb' file."
    Private Const S_WRONGFILE_TEAM As String _
        = "Status: The 'Team.mdb' file does not have the required format."
    Private Const S_REG_KEY As String = "Databases"
    Public sCodeDbPath As String = ""
    Public fSpecialDbLogin As Boolean
    Public sDbLoginUsername As String = ""
    Public sDbPassword As String = ""
    ''' <summary>
    ''' Lower-cased personal and team paths captured at the end of InitOptions; SaveOptions compares
    ''' against them to tell whether the user changed a path.
    ''' </summary>
    Private m_sDB1 As String = ""
    Private m_sDB2 As String = ""
    Private m_bDatabasesModified As Boolean
    ''' <summary>
    ''' False while InitOptions fills the controls, so the TextChanged and CheckedChanged handlers
    ''' do not report restart needs for values that came from the settings store.
    ''' </summary>
    Private m_bCanRaise As Boolean
    ''' <summary>
    ''' Starts as Nothing; SetDelayedHint treats that as "no hint yet" so the first call always arms
    ''' the timer.
    ''' </summary>
    Private sDelayedHint As String
    Private sHintchkDontUsePrivateDBEngine As String
    Private sHintllbDbPathPers As String
    Private sHintllbDbPathTeam As String

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Click, MouseMove, Enter, GotFocus, Validate, ValueChanged events"


    Private Sub chkUseSpecialLoginIdentification_Click(ByVal sender As System.Object, _
                                                       ByVal e As System.EventArgs) _
                                                       Handles _
        chkUseSpecialLoginIdentification.Click

        ' Handles Click rather than CheckedChanged, so setting Checked from code does not run
        ' this; InitOptions therefore sets the Enabled states itself.
        Dim bChecked As Boolean

        bChecked = chkUseSpecialLoginIdentification.Checked
        txtUserName.Enabled = bChecked
        txtPassword.Enabled = bChecked
        lblUserName.Enabled = bChecked
        lblPassword.Enabled = bChecked

    End Sub

    ''' <summary>
    ''' Sets the personal status label in three cases: file missing, file opened with a Languages
    ''' table, or file unreadable or lacking that table.
    ''' </summary>
    Private Sub ValidatePers()

        Dim sFolder As String
        Dim dbX As Database
        Dim tdX As TableDef

        sFolder = lblLabelPathPersonal.Text.Trim()
        If Not sFolder.EndsWith("\") Then sFolder = sFolder & "\"
        If Not File.Exists(sFolder & "Personal.mdb") Then
            lblPersonalDBStatus.Text = S_NOFILE_PERS
            lblPersonalDBStatus.ForeColor = Color.Red
        Else
            Try
                ' Any failure in opening the file or reading the table definition is swallowed,
                ' which leaves tdX as Nothing and leads to the "wrong format" status below.
                dbX = g_oWorkspace.OpenDatabase(sFolder & "Personal.mdb")
                tdX = dbX.TableDefs("Languages")
                ' Validation has a side effect: CheckLanguages may insert a row into the database
                ' being checked. If it throws after tdX was set, the status still reads as valid.
                CheckLanguages(dbX)
            Catch ex As Exception
                'database cannot be opened
            Finally
                ' The Finally block closes the database whether or not the checks succeeded, so no
                ' file handle stays open after validation.
                If dbX IsNot Nothing Then dbX.Close()
                dbX = Nothing
            End Try
            If tdX IsNot Nothing Then
                lblPersonalDBStatus.Text = S_YESFILE_PERS
                lblPersonalDBStatus.ForeColor = SystemColors.ControlText
            Else
                lblPersonalDBStatus.Text = S_WRONGFILE_PERS
                lblPersonalDBStatus.ForeColor = Color.Red
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same three-way check as ValidatePers, applied to Team.mdb and the team status label.
    ''' </summary>
    Private Sub ValidateTeam()

        Dim sFolder As String
        Dim dbX As Database
        Dim tdX As TableDef

        sFolder = lblLabelPathTeam.Text.Trim()
        If Not sFolder.EndsWith("\") Then sFolder = sFolder & "\"
        If Not File.Exists(sFolder & "Team.mdb") Then
            lblTeamDBStatus.Text = S_NOFILE_TEAM
            lblTeamDBStatus.ForeColor = Color.Red
        Else
            Try
                dbX = g_oWorkspace.OpenDatabase(sFolder & "Team.mdb")
                tdX = dbX.TableDefs("Languages")
                CheckLanguages(dbX)
            Catch ex As Exception
                'database cannot be opened
            Finally
                If dbX IsNot Nothing Then dbX.Close()
                dbX = Nothing
            End Try
            If tdX IsNot Nothing Then
                lblTeamDBStatus.Text = S_YESFILE_TEAM
                lblTeamDBStatus.ForeColor = SystemColors.ControlText
            Else
                lblTeamDBStatus.Text = S_WRONGFILE_TEAM
                lblTeamDBStatus.ForeColor = Color.Red
            End If
        End If

    End Sub

    ''' <summary>
    ''' Scans the Languages table of the given database and, when no Name equals "visual c++" after
    ''' trimming and lower-casing, appends a row named "Visual C++" with language type ltVCPP. For
    ''' example, a row " Visual C++ " counts as found, so nothing is added.
    ''' </summary>
    Private Sub CheckLanguages(ByVal dbX As Database)

        Dim fVisCPPFound As Boolean
        Dim tblX As Recordset
        Dim cntIndex As Integer
        Dim sVal As String = ""

        ' Returns without scanning when the global database server reports it cannot ensure its
        ' database is open.
        If Not g_oDbServer.InsureDbOpened(False) Then Exit Sub

        tblX = dbX.OpenRecordset("Languages", RecordsetTypeEnum.dbOpenTable)
        If tblX Is Nothing Then Exit Sub

        fVisCPPFound = False
        With tblX
            Do Until .EOF
                If Not IsDBNull(.Fields("Name").Value) Then
                    sVal = CStr(.Fields("Name").Value)
                    If sVal.Trim.ToLower.Equals("visual c++") Then fVisCPPFound = True
                End If
                .MoveNext()
            Loop
            If Not fVisCPPFound Then
                ' From here on, errors are ignored, so a failed AddNew or Update leaves the table
                ' unchanged without raising to the caller.
                On Error Resume Next
                .MoveFirst()
                .MoveLast(Options:=0)
                .AddNew()
                .Fields("Name").Value = "Visual C++"
                .Fields("LangType").Value = TLANGTYPE.ltVCPP
                .Update(UpdateType:=1, Force:=False)
            End If
        End With

        tblX.Close()
        tblX = Nothing

    End Sub

    Private Sub chkDontUsePrivateDBEngine_Enter(ByVal sender As System.Object, _
                                                ByVal e As System.EventArgs) _
                                                Handles _
        chkDontUsePrivateDBEngine.Enter

        RaiseEvent ShowHint(sHintchkDontUsePrivateDBEngine)

    End Sub

    ''' <summary>
    ''' Compares the checkbox with the stored DontUsePrivDBEngine value and raises
    ''' RestartInfoChanged(True) only when they differ. For example, stored 1 and checkbox unchecked
    ''' gives True; re-checking it gives False.
    ''' </summary>
    Private Sub chkDontUsePrivateDBEngine_CheckedChanged(ByVal sender As System.Object, _
                                                         ByVal e As System.EventArgs) _
                                                         Handles _
        chkDontUsePrivateDBEngine.CheckedChanged

        Dim CurVal As Boolean
        Dim KeepVal As Boolean

        On Error Resume Next

        If Not m_bCanRaise Then Exit Sub
        CurVal = chkDontUsePrivateDBEngine.Checked
        ' If reading or converting the setting fails, Resume Next leaves KeepVal at False, so an
        ' unchecked box then counts as unchanged.
        KeepVal = CInt(g_oAppSettings_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0)) <> 0
        If CurVal = KeepVal Then
            RaiseEvent RestartInfoChanged(False)
        Else
            RaiseEvent RestartInfoChanged(True)
        End If

    End Sub

    ''' <summary>
    ''' Opens a folder browser that also lists files, starting at the current personal path. It
    ''' stores the chosen folder with a trailing backslash and revalidates right away, so the status
    ''' label reflects the new choice.
    ''' </summary>
    Private Sub llbDbPathPers_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles _
        llbDbPathPers.Click

        Dim oDlg As CBrowseForFolderEx
        Dim sPath As String = ""

        Try
            oDlg = New CBrowseForFolderEx
            With oDlg
                .InitialPath = lblLabelPathPersonal.Text
                ' The dialog is owned by the hosting form's window, so it stays modal to the
                ' options window.
                .HWndOwner = ParentForm.Handle.ToInt32()
                .DialogTitle = "Please select below the location of the 'Personal.mdb' database"
                .Flags = EBrowseForFolderFlags.eBrowseForFolderFlag_IncludeFiles
                If .Browse Then
                    sPath = .SelectedPath.Trim()
                    If sPath.Length > 0 Then
                        If Not sPath.EndsWith("\") Then sPath = sPath & "\"
                        lblLabelPathPersonal.Text = sPath
                        ValidatePers()
                    End If
                End If
            End With
        Catch ex As Exception
            ExceptionMessage("Exception while locating the 'Personal.mdb' database file.", ex)
        End Try

        oDlg = Nothing

    End Sub

    ''' <summary>
    ''' Team counterpart of llbDbPathPers_Click; the selected path is not trimmed here before the
    ''' trailing backslash is added.
    ''' </summary>
    Private Sub llbDbPathTeam_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles _
        llbDbPathTeam.Click

        Dim oDlg As CBrowseForFolderEx
        Dim sPath As String = ""

        Try
            oDlg = New CBrowseForFolderEx
            With oDlg
                .InitialPath = lblLabelPathTeam.Text
                .HWndOwner = ParentForm.Handle.ToInt32()
                .DialogTitle = "Please select below the location of the 'Team.mdb' database"
                .Flags = EBrowseForFolderFlags.eBrowseForFolderFlag_IncludeFiles
                If .Browse Then
                    sPath = .SelectedPath
                    If sPath.Length > 0 Then
                        If Not sPath.EndsWith("\") Then sPath = sPath & "\"
                        lblLabelPathTeam.Text = sPath
                        ValidateTeam()
                    End If
                End If
            End With
        Catch ex As Exception
            ExceptionMessage("Exception while locating the 'Team.mdb' database file.", ex)
        End Try

        oDlg = Nothing

    End Sub

    Private Sub llbDbPathPers_Enter(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles _
        llbDbPathPers.Enter

        RaiseEvent ShowHint(sHintllbDbPathPers)

    End Sub

    Private Sub llbDbPathTeam_Enter(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles _
        llbDbPathTeam.Enter

        RaiseEvent ShowHint(sHintllbDbPathTeam)

    End Sub

    ''' <summary>
    ''' Reports a restart need only on transitions: the static flag remembers whether True was last
    ''' raised, so typing several characters raises at most one event in each direction.
    ''' </summary>
    Private Sub lblTeamDBPath_TextChanged(ByVal sender As Object, _
                                          ByVal e As System.EventArgs) _
                                          Handles _
        lblTeamDBPath.TextChanged

        Static fTeamDBChanged As Boolean
        Dim sPathDefault As String = ""
        Dim oSuppGlobal As CSuppGlobal
        Dim sPathRegistry As String

        On Error Resume Next

        If Not m_bCanRaise Then Exit Sub

        oSuppGlobal = New CSuppGlobal
        sPathDefault = oSuppGlobal.MyCsDocsFolder & "Databases\"
        oSuppGlobal = Nothing

        ' The stored team path falls back to the user's documents Databases folder and is
        ' normalised with a trailing backslash before the comparison, e.g. stored "D:\Db" becomes
        ' "D:\Db\".
        sPathRegistry = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "TeamDbPath", _
            CObj(sPathDefault))).Trim()
        If Not sPathRegistry.EndsWith("\") Then sPathRegistry = sPathRegistry & "\"

        ' Exact string comparison against the shown team path: "D:\Db\" matches, but "d:\db\"
        ' counts as changed.
        If lblLabelPathTeam.Text = sPathRegistry Then
            If fTeamDBChanged Then
                RaiseEvent RestartInfoChanged(False)
                fTeamDBChanged = False
            End If
        Else
            If Not fTeamDBChanged Then
                RaiseEvent RestartInfoChanged(True)
                fTeamDBChanged = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Exceptions are swallowed and e.Cancel is never set, so leaving the field always succeeds and
    ''' only the status label changes.
    ''' </summary>
    Private Sub lblTeamDBPath_Validating(ByVal sender As Object, _
                                         ByVal e As System.ComponentModel.CancelEventArgs) _
                                         Handles _
        lblTeamDBPath.Validating

        Try
            ValidateTeam()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Personal counterpart of lblTeamDBPath_TextChanged, with its own static flag and the
    ''' PersonalDbPath setting.
    ''' </summary>
    Private Sub lblPersonalDbPath_TextChanged(ByVal sender As Object, _
                                              ByVal e As System.EventArgs) _
                                              Handles _
        lblPersonalDbPath.TextChanged

        Static fPersDBChanged As Boolean
        Dim sPathDefault As String = ""
        Dim oSuppGlobal As CSuppGlobal
        Dim sPathRegistry As String

        On Error Resume Next

        If Not m_bCanRaise Then Exit Sub

        oSuppGlobal = New CSuppGlobal
        sPathDefault = oSuppGlobal.MyCsDocsFolder & "Databases\"
        oSuppGlobal = Nothing

        sPathRegistry = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "PersonalDbPath", _
            CObj(sPathDefault))).Trim()
        If Not sPathRegistry.EndsWith("\") Then sPathRegistry = sPathRegistry & "\"

        If lblLabelPathPersonal.Text = sPathRegistry Then
            If fPersDBChanged Then
                RaiseEvent RestartInfoChanged(False)
                fPersDBChanged = False
            End If
        Else
            If Not fPersDBChanged Then
                RaiseEvent RestartInfoChanged(True)
                fPersDBChanged = True
            End If
        End If

    End Sub

    Private Sub lblPersonalDbPath_Validating(ByVal sender As Object, _
                                             ByVal e As System.ComponentModel.CancelEventArgs) _
                                             Handles _
        lblPersonalDbPath.Validating

        Try
            ValidatePers()
        Catch
        End Try

    End Sub

#End Region
#Region "Interface Implementation"

    ''' <summary>
    ''' The order matters here. Raising is disabled, the labels are filled from the settings store
    ''' (or the default Databases folder when the setting is blank), each path is validated, the
    ''' baselines are captured, and only then is raising enabled again.
    ''' </summary>
    Public Sub InitOptions()

        Dim sInitialDirectory As String
        Dim sNewFolder As String = ""
        Dim sDbPath As String = ""
        Dim oSupp As CSuppGlobal

        m_bCanRaise = False
        sInitialDirectory = ""
        'get the path to CodeDevelop directory, so we can initialize controls with it. 
        'the other values are obtained from the registry
        oSupp = New CSuppGlobal
        sInitialDirectory = oSupp.MyCsDocsFolder & "Databases\"
        oSupp = Nothing

        sDbPath = sInitialDirectory

        'success for the personal path
        sNewFolder = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "PersonalDbPath", ""))
        sNewFolder = sNewFolder.Trim()
        ' A blank setting stays blank here, so the check below can fall back to the default folder
        ' instead of using a lone backslash.
        If sNewFolder.Length > 0 Then
            If Not sNewFolder.EndsWith("\") Then sNewFolder = sNewFolder & "\"
        End If
        If sNewFolder.Length > 0 Then
            lblLabelPathPersonal.Text = sNewFolder
        Else
            lblLabelPathPersonal.Text = sDbPath
        End If
        ValidatePers()

        'success for the team path
        sNewFolder = ""
        sNewFolder = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "TeamDbPath", ""))
        sNewFolder = sNewFolder.Trim
        If sNewFolder.Length > 0 Then
            If Not sNewFolder.EndsWith("\") Then sNewFolder = sNewFolder & "\"
        End If
        If sNewFolder.Length > 0 Then
            lblLabelPathTeam.Text = sNewFolder
        Else
            lblLabelPathTeam.Text = sDbPath
        End If
        ValidateTeam()

        chkDontUsePrivateDBEngine.Checked _
            = CInt(g_oAppSettings_HKCU.GetSetting("Settings", "DontUsePrivDBEngine", 0)) <> 0
        chkUseSpecialLoginIdentification.Checked _
            = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "UseSpecialLogin", 0)) <> 0
        txtUserName.Text = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "DbUsername", "")).Trim
        txtPassword.Text = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "DbPassword", "")).Trim
        txtUserName.Enabled = chkUseSpecialLoginIdentification.Checked
        txtPassword.Enabled = txtUserName.Enabled

        ' Captured after both labels are final, so SaveOptions sees no change until the user edits
        ' a path.
        m_sDB1 = lblLabelPathPersonal.Text.ToLower
        m_sDB2 = lblLabelPathTeam.Text.ToLower

        m_bCanRaise = True

    End Sub

    ''' <summary>
    ''' Paths are written only when their status shows a valid file and the trimmed path differs
    ''' case-insensitively from the InitOptions baseline. For example, a baseline "c:\db\" and a
    ''' label "C:\DB\" write nothing. The engine and login settings are written on every call.
    ''' </summary>
    Public Sub SaveOptions()

        Dim sFolder As String = ""
        With g_oAppSettings_HKCU
            If lblPersonalDBStatus.Text.Equals(S_YESFILE_PERS) Then
                sFolder = lblLabelPathPersonal.Text.Trim
                If sFolder.Length > 0 AndAlso Not sFolder.ToLower.Equals(m_sDB1) Then
                    ' Once set, this flag stays True for the life of the pane; nothing in this
                    ' class resets it.
                    m_bDatabasesModified = True
                    .SaveSetting(S_REG_KEY, "PersonalDbPath", CObj(sFolder))
                    .SaveSetting(S_REG_KEY, "PersonalDbPathSetByUser", "Yes")
                End If
            End If
            If lblTeamDBStatus.Text.Equals(S_YESFILE_TEAM) Then
                sFolder = lblLabelPathTeam.Text.Trim
                If sFolder.Length > 0 AndAlso Not sFolder.ToLower.Equals(m_sDB2) Then
                    m_bDatabasesModified = True
                    .SaveSetting(S_REG_KEY, "TeamDbPath", CObj(sFolder))
                    .SaveSetting(S_REG_KEY, "TeamDbPathSetByUser", "Yes")
                End If
            End If
            ' IIf yields 1 or 0 as the stored value, which InitOptions reads back with CInt(...)
            ' <> 0.
            .SaveSetting("Settings", "DontUsePrivDBEngine", _
                        IIf(chkDontUsePrivateDBEngine.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "UseSpecialLogin", _
                        IIf(chkUseSpecialLoginIdentification.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "DbUsername", txtUserName.Text.Trim)
            .SaveSetting(S_REG_KEY, "DbPassword", txtPassword.Text.Trim)
        End With

    End Sub

#End Region
#Region "SetHints + MouseMove (Give clues on various controls)"

    Private Sub SetHintVariables()

        sHintchkDontUsePrivateDBEngine = "Use this option to specify whether the DAO DBEngine " _
            & "object used by CodeSMART should be private (PrivDBEngine) or not."
        sHintllbDbPathPers = "Click to open a dialog that allows you to choose between " _
            & "several Personal.mdb database files."
        sHintllbDbPathTeam = "Click to open a dialog that allows you to choose between " _
            & "several Team.mdb database files."

    End Sub

    Private Sub chkDontUsePrivateDBEngine_MouseMove(ByVal sender As Object, _
                                                    ByVal e As System.Windows.Forms.MouseEventArgs) _
                                                    Handles _
        chkDontUsePrivateDBEngine.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkDontUsePrivateDBEngine)

    End Sub

    Private Sub llbDbPathPers_MouseMove(ByVal sender As Object, _
                                        ByVal e As System.Windows.Forms.MouseEventArgs) _
                                        Handles _
        llbDbPathPers.MouseMove

        SetDelayedHint(e.X, e.Y, sHintllbDbPathPers)

    End Sub

    Private Sub llbDbPathTeam_MouseMove(ByVal sender As Object, _
                                        ByVal e As System.Windows.Forms.MouseEventArgs) _
                                        Handles _
        llbDbPathTeam.MouseMove

        SetDelayedHint(e.X, e.Y, sHintllbDbPathTeam)

    End Sub

    ''' <summary>
    ''' Passing no hint makes SetDelayedHint revert to the empty hint, which the timer shows as the
    ''' default help text.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

        SetDelayedHint(X, Y)

    End Sub

    ''' <summary>
    ''' Arms a 500 ms one-shot timer whenever the requested hint differs from the pending one. A
    ''' move to new coordinates with the same hint does not restart the timer, so the hint still
    ''' appears on schedule while the mouse keeps moving over one control.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' Drops repeated MouseMove events at the same coordinates with the same hint.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        ' VB treats Nothing and "" as equal in <>, so the Is Nothing test is what lets the first
        ' call with an empty hint still store it and start the timer.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' SynchronizingObject makes Elapsed run on the control's UI thread, so raising
                ' ShowHint there can safely update controls.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stopping before starting resets the countdown, so only the last hint requested
            ' within 500 ms is shown.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub

    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    ''' <summary>
    ''' Stops the timer so each arming shows exactly one hint; an empty pending hint shows the
    ''' generic help sentence.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) _
                                        Handles _
        oTmrDelayedHint.Elapsed

        On Error Resume Next

        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

    ''' <summary>
    ''' Returns False only when the coordinates equal the last recorded pair. The pair (-1, -1)
    ''' always returns True and is not recorded. The statics start at 0, so a first call at (0, 0)
    ''' returns False. The pair is shared by all controls on the pane.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        'Aug.03 2004 New solution to prevent flooding of MouseMove Events:
        '   When a control is moved in Studio mode the user control (or any other control
        '   for that matter) gets a MouseMove (WM_MOUSEMOVE) event. I limited these by
        '   checking if the mouse has moved. If not, I suppress the event.

        Static nXPrev, nYPrev As Integer

        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf nXPrev = X And nYPrev = Y Then
            ShowDescription = False
        Else
            nXPrev = X
            nYPrev = Y
            ShowDescription = True
        End If

    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                             Handles MyBase.MouseMove

        ClearDescription(e.X, e.Y)

    End Sub

    ''' <summary>
    ''' Stopping and disposing the timer keeps a pending Elapsed from raising ShowHint after the
    ''' pane is gone.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills the hint strings, then clears the description with (-1, -1). That call bypasses the
    ''' same-position check and arms the timer, so the default help text appears 500 ms after
    ''' loading.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                        Handles MyBase.Load

        On Error Resume Next

        SetHintVariables()
        ClearDescription(-1, -1)

    End Sub

#End Region

    ''' <summary>
    ''' Raised from focus handlers at once and from the timer after a hover delay; the text is meant
    ''' for the host's description area.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Raised with True when a path or engine option now differs from the stored value, and with
    ''' False when it matches again.
    ''' </summary>
    Public Event RestartInfoChanged(ByVal NeedRestart As Boolean)

    ''' <summary>
    ''' Tells the caller whether SaveOptions has stored a new personal or team database path.
    ''' </summary>
    Public ReadOnly Property DatabasesModified() As Boolean
        Get
            DatabasesModified = m_bDatabasesModified
        End Get
    End Property

End Class
