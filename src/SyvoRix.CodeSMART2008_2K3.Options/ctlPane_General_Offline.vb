' Options pane for choosing where the offline databases live, whether and how often they update
' automatically, and for starting an update at once. InitOptions loads the values stored under the
' offline-databases registry key into the controls and remembers the starting path and auto-update
' state. SaveOptions writes the controls back and compares against those remembered values to flag
' a path set by the user and a change of update mode. Focus and mouse-move handlers share one
' pending hint and a 500 ms timer that raises ShowHint for the host's status bar. InitOptions must
' run before SaveOptions or the update button, since both rely on values it stores.
Option Explicit On

Imports System.IO

Imports SolvaRen
Imports SyvoRix.CodeSMART2008_2K3.Globals.Utils
Imports SyvoRix.CodeSMART2008_2K3.Globals


Friend Class ctlPane_General_Offline

    'constants

    Private Const S_REG_KEY As String = "Databases\Offline"
    ''' <summary>
    ''' Shown in lblDBStatus by ValidateOffline when neither database file is found in the chosen
    ''' folder.
    ''' </summary>
    Private Const S_NOFILE = "Status: This folder does not contain the offline databases."
    Private Const S_YESFILE = "Status: This folder contains the offline databases."

    'members

    Private m_sPath As String = ""
    ''' <summary>
    ''' Auto-update state at load, compared in SaveOptions to set m_bUpdateModeChanged.
    ''' </summary>
    Private m_UseAutoUpdate_OldValue As Boolean

    Private m_bUpdateModeChanged As Boolean
    ''' <summary>
    ''' Registry path at load, with a trailing backslash added; SaveOptions compares the path being
    ''' saved against it.
    ''' </summary>
    Private m_sInitialRegSetting As String = ""

#Region "Delayed Hint"
    ''' <summary>
    ''' Hint waiting for the timer; it starts as Nothing, which SetDelayedHint treats as a changed
    ''' hint so the first call always arms the timer.
    ''' </summary>
    Private sDelayedHint As String

    Private sHinttxtAutoSave As String
    Private sHintchkAutomaticallyUpdate As String
    Private sHintchkAskFor As String
    Private sHintcmdUpdate As String
    Private sHintllbOffLinePath As String

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub InitOptions()

        Dim sPath As String = ""
        Dim sNoDBsPath As String
        Dim ex As Exception
        Dim sOfDBPath As String = ""
        Dim oUtils As New CSuppGlobal
        Dim oCSet As CAppSettings
        sNoDBsPath = ""

        ' The default location is a subfolder of the user's CodeSMART documents folder and ends in
        ' a backslash like the stored setting.
        sNoDBsPath = oUtils.MyCsDocsFolder & "Databases\Offline\"
        oUtils = Nothing

        oCSet = g_oAppSettings_HKCU

        m_sInitialRegSetting = CType(oCSet.GetSetting(S_REG_KEY, "OfflineDbPath", ""), String).Trim()
        ' The trailing backslash is normalised so stored paths compare and join with file names
        ' the same way as paths picked in llbOffLinePath_Click.
        If m_sInitialRegSetting.Length > 0 AndAlso Not m_sInitialRegSetting.EndsWith("\") Then m_sInitialRegSetting &= "\"

        If m_sInitialRegSetting.Length > 0 Then
            lblOfflinePath.Text = m_sInitialRegSetting
        Else
            lblOfflinePath.Text = sNoDBsPath
            ' If creating the folder fails the user is told, but the default path is still stored
            ' and shown, so ValidateOffline reports the databases as missing.
            If Directory.Exists(sNoDBsPath) = False Then
                Try
                    Directory.CreateDirectory(sNoDBsPath)
                Catch ex
                    MsgBox("Could not create offline databases location. Tried and failed creating folder: '" & sNoDBsPath & "'" & vbCrLf & vbCrLf & "Error message: " & ex.Message, MsgBoxStyle.Critical, "CodeSMART")
                End Try
            End If
            ' Storing the default at once means later loads take the first branch.
            oCSet.SaveSetting(S_REG_KEY, "OfflineDbPath", sNoDBsPath)
            m_sInitialRegSetting = sNoDBsPath
        End If

        ValidateOffline()
        ' Missing values default to 1 (checked) for both boxes and "48" hours for the interval.
        chkAutomaticallyUpdate.Checked = CType(oCSet.GetSetting(S_REG_KEY, "UseAutomaticalUpdate", 1), Integer) <> 0
        chkAskFor.Checked = CType(oCSet.GetSetting(S_REG_KEY, "AskForConfirmation", 1), Integer) <> 0
        txtAutoSave.Text = CType(oCSet.GetSetting(S_REG_KEY, "UpdateInterval", "48"), String).Trim()

        ' Called directly so the interval and confirmation controls are enabled to match the
        ' loaded checkbox, since setting Checked from code does not raise Click.
        chkAutomaticallyUpdate_Click(Nothing, Nothing)

        'save for future reference
        m_UseAutoUpdate_OldValue = chkAutomaticallyUpdate.Checked

        ' clean up
        oCSet = Nothing

        m_sPath = lblOfflinePath.Text

    End Sub

    Public Sub SaveOptions()
        Dim sOff As String = ""
        Dim oRegCSet As CAppSettings
        oRegCSet = g_oAppSettings_HKCU

        'save offline db path reg. key and offline database subdirectory
        'saving the path for the offline databases
        sOff = lblOfflinePath.Text.Trim()
        oRegCSet.SaveSetting(S_REG_KEY, "OfflineDbPath", sOff)

        'register the setting as being set by the user if it changed its value after the dialog was opened
        If m_sInitialRegSetting.ToLower() <> sOff.ToLower() Then
            oRegCSet.SaveSetting(S_REG_KEY, "OfflineDbPathSetByUser", "Yes")
        End If

        'saving the other settings
        oRegCSet.SaveSetting(S_REG_KEY, "UseAutomaticalUpdate", IIf(chkAutomaticallyUpdate.Checked, 1, 0))
        oRegCSet.SaveSetting(S_REG_KEY, "AskForConfirmation", IIf(chkAskFor.Checked, 1, 0))
        oRegCSet.SaveSetting(S_REG_KEY, "UpdateInterval", txtAutoSave.Text.Trim())

        'all done
        'see if the user changed anything
        m_bUpdateModeChanged = Not (chkAutomaticallyUpdate.Checked = m_UseAutoUpdate_OldValue)

        oRegCSet = Nothing
    End Sub

    Public ReadOnly Property OfflineDBPath() As String
        Get
            Return lblOfflinePath.Text
        End Get
    End Property

    Public ReadOnly Property UpdateModeChanged() As Boolean
        Get
            Return m_bUpdateModeChanged
        End Get
    End Property

    ''' <summary>
    ''' Also called from InitOptions with Nothing arguments; it reads only the checkbox, so the
    ''' arguments are not used.
    ''' </summary>
    Private Sub chkAutomaticallyUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutomaticallyUpdate.Click
        Dim bUse As Boolean

        bUse = chkAutomaticallyUpdate.Checked
        txtAutoSave.Enabled = bUse
        lblLabel1.Enabled = bUse
        chkAskFor.Enabled = bUse

    End Sub

    Private Sub txtAutoSave_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAutoSave.Enter
        RaiseEvent ShowHint(sHinttxtAutoSave)
        txtAutoSave.SelectAll()
    End Sub

    ''' <summary>
    ''' Keeps the interval a number of hours from 1 to 96. Text such as "abc" makes CInt throw, iVal
    ''' stays 0, the text becomes "0", and the range check then turns it into "48"; "100" also
    ''' becomes "48", while "12" is kept.
    ''' </summary>
    Private Sub txtAutoSave_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAutoSave.Leave
        If Not IsNumeric(txtAutoSave.Text) Then
            Dim iVal As Integer = 0
            Try
                iVal = CInt(txtAutoSave.Text)
            Catch ex As Exception

            End Try
            txtAutoSave.Text = iVal.ToString()
        End If
        If CDbl(txtAutoSave.Text) < 1 Or CDbl(txtAutoSave.Text) > 96 Then txtAutoSave.Text = "48"
    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        Dim RegCSettings As CAppSettings
        ' With Resume Next, the old path is still restored if the update raises an error, and the
        ' error is reported instead of the done message.
        On Error Resume Next


        ' The path is written to the registry for the duration of the update because
        ' UpdateOfflineDatabases receives the settings object rather than a path; the path from
        ' load is put back afterwards, so an unsaved path can be used without being committed.
        If lblOfflinePath.Text.Trim().Length > 0 Then
            ' update offline databases
            ' validate path and update regiser path; save old path and register it back if all went well
            RegCSettings = g_oAppSettings_HKCU
            RegCSettings.SaveSetting(S_REG_KEY, "OfflineDbPath", lblOfflinePath.Text.Trim())
            g_oDbServer.UpdateOfflineDatabases(g_oAppSettings_HKCU)
            g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "OfflineDbPath", m_sPath)
            If Err.Number <> 0 Then
                MsgBox("Update offline databases operation failed." & vbCrLf & vbCrLf & "Error message: " & Err.Description, MsgBoxStyle.Critical, "CodeSMART")
            Else
                MsgBox("Update offline databases operation - done.", MsgBoxStyle.Information, "CodeSMART")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The databases count as present when either Personal.mdb or Team.mdb exists in the folder;
    ''' the backslash is appended so a label without one still forms a valid file path.
    ''' </summary>
    Private Sub ValidateOffline()
        Dim Path As String = ""


        Path = lblOfflinePath.Text.Trim()
        If Path.EndsWith("\") = False Then Path &= "\"

        If File.Exists(Path & "Personal.mdb") OrElse File.Exists(Path & "Team.mdb") Then
            lblDBStatus.Text = S_YESFILE
        Else
            lblDBStatus.Text = S_NOFILE
        End If
    End Sub

    Private Sub chkAutomaticallyUpdate_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutomaticallyUpdate.Enter
        RaiseEvent ShowHint(sHintchkAutomaticallyUpdate)
    End Sub

    Private Sub chkAskFor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAskFor.Enter
        RaiseEvent ShowHint(sHintchkAskFor)
    End Sub

    Private Sub cmdUpdate_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUpdate.Enter
        RaiseEvent ShowHint(sHintcmdUpdate)
    End Sub

    ''' <summary>
    ''' Any exception from the dialog, including a missing parent form when reading its handle, is
    ''' reported through ExceptionMessage; cancelling or an empty selection leaves the path
    ''' unchanged.
    ''' </summary>
    Private Sub llbOffLinePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles llbOffLinePath.Click
        Dim DirDialog As CBrowseForFolderEx
        Dim sNewPath As String = ""
        Try
            DirDialog = New CBrowseForFolderEx
            With DirDialog
                .InitialPath = lblOfflinePath.Text
                .HWndOwner = Me.ParentForm.Handle.ToInt32()
                .DialogTitle = "Please select below the location of the offline databases"
                .Flags = EBrowseForFolderFlags.eBrowseForFolderFlag_ReturnOnlyFSDirs
                If .Browse() Then
                    sNewPath = .SelectedPath.Trim()
                    If sNewPath.Length > 0 Then
                        If sNewPath.EndsWith("\") = False Then sNewPath &= "\"
                        lblOfflinePath.Text = sNewPath
                        ValidateOffline()
                    End If
                End If
            End With
        Catch ex As Exception
            ExceptionMessage("Exception while locating the offline databases.", ex)
        End Try
        DirDialog = Nothing
    End Sub

    Private Sub llbOffLinePath_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbOffLinePath.Enter
        RaiseEvent ShowHint(sHintllbOffLinePath)
    End Sub

    ''' <summary>
    ''' Runs on every label change, including those from InitOptions and the browse dialog; an
    ''' exception is dropped, leaving the previous status text.
    ''' </summary>
    Private Sub lblOfflinePath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOfflinePath.TextChanged
        Try
            ValidateOffline()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same clamp as on Leave, run again after validation so the value is in range before
    ''' SaveOptions stores it.
    ''' </summary>
    Private Sub txtAutoSave_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAutoSave.Validated
        If Not IsNumeric(txtAutoSave.Text) Then
            Dim iVal As Integer = 0

            Try
                iVal = CInt(txtAutoSave.Text)
            Catch ex As Exception

            End Try

            txtAutoSave.Text = iVal.ToString()
        End If
        If CInt(txtAutoSave.Text) < 1 Or CInt(txtAutoSave.Text) > 96 Then txtAutoSave.Text = "48"
    End Sub


#Region "Delayed Hint Functions"
    'controls delayed Status Bar hints
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    'hints
    Public Event ShowHint(ByVal HintMsg As String) 'to Command Bars

    ''' <summary>
    ''' Filled on Load; until then the hint fields are Nothing.
    ''' </summary>
    Private Sub SetHintVariables()
        sHinttxtAutoSave = "Enter here the time interval (in hours) at which CodeSMART will update the offline databases."
        sHintchkAutomaticallyUpdate = "Check this option if you want CodeSMART to automatically update the offline databases at a specific interval."
        sHintchkAskFor = "Check this option to have a confirmation dialog pop up before updating the offline databases."
        sHintcmdUpdate = "Click to immediately update the offline databases."
        sHintllbOffLinePath = "Click to change the offline databases location."
    End Sub

    Private Sub txtAutoSave_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtAutoSave.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtAutoSave)
    End Sub

    Private Sub chkAutomaticallyUpdate_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAutomaticallyUpdate.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkAutomaticallyUpdate)
    End Sub

    Private Sub chkAskFor_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAskFor.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkAskFor)
    End Sub

    Private Sub cmdUpdate_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdUpdate.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmdUpdate)
    End Sub

    Private Sub llbOffLinePath_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles llbOffLinePath.MouseMove
        SetDelayedHint(e.X, e.Y, sHintllbOffLinePath)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Each control's mouse-move handler passes its own hint; the pane background passes none
    ''' through ClearDescription.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        'calling again the same function to see if the pointer is still on the same control
        'with the same hint
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub
        ' The Nothing check is needed because VB's <> treats Nothing as equal to "", so the first
        ' call with an empty hint would otherwise never start the timer.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then 'hint changed

            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' SynchronizingObject makes Elapsed run on this control's UI thread, so ShowHint
                ' reaches UI code on the right thread.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            With oTmrDelayedHint 'interval in milliseconds: set off interval
                ' Each hint change restarts the countdown, so quickly passing over several
                ' controls shows only the last hint, 500 ms after it was reached.
                .Stop()
                .Start() 'start the interval to check the mouse position
            End With
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping first makes the timer fire once per hint change.
        oTmrDelayedHint.Stop()
        ' An empty hint means the pointer is over the background, so a general prompt is shown
        ' instead.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' The last position is kept in Static variables between calls; (-1, -1) forces True without
    ''' updating it. Example: a move to (10, 5) returns True and stores it, and a second event at
    ''' (10, 5) returns False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iLastX As Integer
        Static iLastY As Integer
        If X = -1 And Y = -1 Then 'coming from over the control
            ShowDescription = True
        ElseIf iLastX = X And iLastY = Y Then 'just changed controls and this is a dummy move event
            ShowDescription = False
        Else 'new mouse position
            iLastX = X
            iLastY = Y
            ShowDescription = True
        End If
    End Function

    ''' <summary>
    ''' Moving over the pane background sets the hint to "", so the general prompt follows after the
    ''' delay.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub
#End Region

    ''' <summary>
    ''' The timer is stopped and disposed so Elapsed cannot fire after the control is gone.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ' Arms the timer with an empty hint, so the general prompt appears 500 ms after the pane
        ' loads.
        ClearDescription(-1, -1)
    End Sub

End Class
