' A settings pane that shows where the offline databases live, reports whether that folder holds
' them, and stores the auto-update options in the per-user settings store. InitOptions fills the
' controls from stored settings and SaveOptions writes them back, so InitOptions must run first:
' it records the starting path and the starting auto-update value that SaveOptions compares
' against. The update button runs an update against the displayed folder without keeping that
' folder. Focus and mouse-move handlers raise ShowHint with a help text, and mouse moves go
' through a 500 ms timer so a hint only appears once the cursor settles on a control.
Imports System.IO
Imports DraraRen
Imports SyvoRix.CodeSMART10.Globals
Imports Timer = System.Timers.Timer


Friend Class ctlPane_General_Offline


''' <summary>
''' Raised with the help text to show for the control under focus or under the mouse, or with a
''' generic prompt when there is none.
''' </summary>
Public Event ShowHint(ByVal HintMsg As String) 

Private Const S_REG_KEY As String = "Databases\Offline"
Private Const S_NOFILE As String = "Status: This folder does not contain the offline databases."
Private Const S_YESFILE As String = "Status: This folder contains the offline databases."

''' <summary>
''' Path shown when InitOptions finished; cmdUpdate_Click writes it back to the settings after an
''' update.
''' </summary>
Private m_sPath As String = ""
Private m_UseAutoUpdate_OldValue As Boolean
Private m_bUpdateModeChanged As Boolean
''' <summary>
''' Stored path as loaded, with a trailing backslash added; SaveOptions compares it
''' case-insensitively with the final path to decide whether to flag the path as user-set.
''' </summary>
Private m_sInitialRegSetting As String = ""
Private WithEvents oTmrDelayedHint As Timer
''' <summary>
''' Hint waiting on the timer; Nothing until the first SetDelayedHint call.
''' </summary>
Private sDelayedHint As String
 Private sHinttxtAutoSave As String
 Private sHintchkAutomaticallyUpdate As String
 Private sHintchkAskFor As String
 Private sHintcmdUpdate As String
 Private sHintllbOffLinePath As String

Public Sub New()
    MyBase.New()
    InitializeComponent()
End Sub

Public Sub InitOptions()

    Dim sPath As String = ""

    sPath = (New CSuppGlobal()).MyCsDocsFolder & "Databases\Offline\"

    With g_oAppSettings_HKCU
        m_sInitialRegSetting = CStr(.GetSetting(S_REG_KEY, "OfflineDbPath", "")).Trim
        ' Normalises to a trailing backslash so later comparisons and file checks use the same
        ' form, e.g. "C:\Db" becomes "C:\Db\".
        If m_sInitialRegSetting.Length > 0 AndAlso Not m_sInitialRegSetting.EndsWith("\") Then m_sInitialRegSetting += "\"
        If m_sInitialRegSetting.Length > 0 Then
            lblOfflinePath.Text = m_sInitialRegSetting
        Else
            ' With no stored path the default folder is used, created if missing, and saved at
            ' once, so the initial setting and the saved one match and SaveOptions does not flag
            ' it as user-set.
            lblOfflinePath.Text = sPath
            If Not Directory.Exists(sPath) Then
                Try
                    Directory.CreateDirectory(sPath)
                Catch ex As Exception
                    MsgBox("Could not create offline databases location. Tried and failed creating folder: '" & sPath & "'" & vbNewLine & vbNewLine & "Error message: " & ex.Message, MsgBoxStyle.Critical, "CodeSMART")
                End Try
            End If
            .SaveSetting(S_REG_KEY, "OfflineDbPath", sPath)
            m_sInitialRegSetting = sPath
        End If

        'Check for the database files:
        ValidateOffline()

        ' A missing value defaults to 1, so auto-update and confirmation start checked, with a 48
        ' hour interval.
        chkAutomaticallyUpdate.Checked = CInt(.GetSetting(S_REG_KEY, "UseAutomaticalUpdate", 1)) <> 0
        chkAskFor.Checked = CInt(.GetSetting(S_REG_KEY, "AskForConfirmation", 1)) <> 0
        txtAutoSave.Text = CStr(.GetSetting(S_REG_KEY, "UpdateInterval", "48")).Trim()
    End With

    ' Setting Checked in code does not go through the Click handler, so it is called directly to
    ' enable or disable the dependent controls to match the loaded value.
    chkAutomaticallyUpdate_Click(Nothing, Nothing)
    m_UseAutoUpdate_OldValue = chkAutomaticallyUpdate.Checked

    m_sPath = lblOfflinePath.Text
End Sub

Public Sub SaveOptions()
    Dim sPath As String = ""
    With g_oAppSettings_HKCU
        sPath = lblOfflinePath.Text.Trim()
        .SaveSetting(S_REG_KEY, "OfflineDbPath", sPath)
        If Not m_sInitialRegSetting.ToLower = sPath.ToLower Then
            .SaveSetting(S_REG_KEY, "OfflineDbPathSetByUser", "Yes")
        End If
        .SaveSetting(S_REG_KEY, "UseAutomaticalUpdate", IIf(chkAutomaticallyUpdate.Checked, 1, 0))
        .SaveSetting(S_REG_KEY, "AskForConfirmation", IIf(chkAskFor.Checked, 1, 0))
        .SaveSetting(S_REG_KEY, "UpdateInterval", txtAutoSave.Text.Trim)
    End With
    ' True only when the checkbox differs from its value at load, e.g. loaded checked and saved
    ' unchecked gives True.
    m_bUpdateModeChanged = (((chkAutomaticallyUpdate.Checked = True) And (m_UseAutoUpdate_OldValue = False)) Or ((chkAutomaticallyUpdate.Checked = False) And (m_UseAutoUpdate_OldValue = True)))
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

Private Sub chkAutomaticallyUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutomaticallyUpdate.Click
    Dim bEnabled As Boolean = chkAutomaticallyUpdate.Checked
    txtAutoSave.Enabled = bEnabled
    lblLabel1.Enabled = bEnabled
    chkAskFor.Enabled = bEnabled
End Sub

Private Sub txtAutoSave_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAutoSave.Enter
    RaiseEvent ShowHint(sHinttxtAutoSave)
    txtAutoSave.SelectAll()
End Sub

Private Sub txtAutoSave_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAutoSave.Leave
    ' Non-numeric text makes CInt throw, so lVal stays 0 and the text becomes "0", which the range
    ' check below then turns into "48".
    If Not IsNumeric(txtAutoSave.Text) Then
        Dim lVal As Integer = 0
        Try
            lVal = CInt(txtAutoSave.Text)
        Catch
        End Try
        txtAutoSave.Text = lVal.ToString
    End If
    Try
        ' Only 1 to 96 hours is kept; for example "120" or "0" becomes "48", while "12" stays.
        If (CInt(txtAutoSave.Text) < 1) Or (CInt(txtAutoSave.Text) > 96) Then
            txtAutoSave.Text = "48"
        End If
    Catch
        txtAutoSave.Text = "48"
    End Try
End Sub

Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
    ' Errors are reported to the user. Even if the update fails, the stored path is still
    ' put back.
    Try

    ' The displayed path is written to the settings only for the length of the update call, so the
    ' settings object passed to UpdateOfflineDatabases holds that path; the Finally block puts
    ' back the path from InitOptions, so a browsed folder is only kept by SaveOptions.
    If lblOfflinePath.Text.Trim.Length > 0 Then
        With g_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "OfflineDbPath", lblOfflinePath.Text.Trim)
        End With

        Try
            g_oDbServer.UpdateOfflineDatabases(g_oAppSettings_HKCU)
        Finally
            With g_oAppSettings_HKCU
                .SaveSetting(S_REG_KEY, "OfflineDbPath", m_sPath)
            End With
        End Try

        MsgBox("Update offline databases operation - done.", MsgBoxStyle.Information, "CodeSMART")
    End If
    Catch ex As Exception
        Utils.ExceptionMessage("Exception while updating the offline databases.", ex)
    End Try
End Sub

Private Sub ValidateOffline()
    Dim sPath As String = ""
    sPath = lblOfflinePath.Text.Trim()
    If Not sPath.EndsWith("\") Then sPath += "\"
    ' Either database file is enough for the folder to count as holding the offline databases.
    If (File.Exists(sPath & "Personal.mdb")) OrElse (File.Exists(sPath & "Team.mdb")) Then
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

Private Sub llbOffLinePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles llbOffLinePath.Click
    Dim sPath As String = ""
    Try
        With New CBrowseForFolderEx()
            .InitialPath = lblOfflinePath.Text
            ' The dialog is owned by the parent form, so a pane with no parent form throws here
            ' and the catch below reports it.
            .HWndOwner = Me.ParentForm.Handle.ToInt32()
            .DialogTitle = "Please select below the location of the offline databases"
            .Flags = EBrowseForFolderFlags.eBrowseForFolderFlag_ReturnOnlyFSDirs
            If .Browse Then
                sPath = .SelectedPath.Trim()
                If sPath.Length > 0 Then
                    ' The same trailing-backslash form as InitOptions; setting the label text also
                    ' raises TextChanged, which validates again.
                    If Not sPath.EndsWith("\") Then sPath += "\"
                    lblOfflinePath.Text = sPath
                    ValidateOffline()
                End If
            End If
        End With
    Catch ex As Exception
        Utils.ExceptionMessage("Exception while locating the offline databases.", ex)
    End Try
End Sub

Private Sub llbOffLinePath_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles llbOffLinePath.Enter
    RaiseEvent ShowHint(sHintllbOffLinePath)
End Sub

Private Sub lblOfflinePath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOfflinePath.TextChanged
    ' Errors are swallowed so an odd path text cannot break the pane during load or browsing.
    Try
        ValidateOffline()
    Catch
    End Try
End Sub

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
''' The hint is only rescheduled when the hint text differs. An empty hint
''' shows the generic text.
''' </summary>
Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
    ' Because Or does not short-circuit, ShowDescription always runs and records the position, but
    ' the whole condition only passes when the hint text differs from the waiting one. On first
    ' load sDelayedHint is Nothing, so an empty hint still counts as different and schedules the
    ' generic text.
    If (ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint)) AndAlso Not String.Equals(sHint, sDelayedHint) Then
        sDelayedHint = sHint
        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New System.Timers.Timer
            oTmrDelayedHint.Interval = 500
            oTmrDelayedHint.SynchronizingObject = Me
        End If
        ' Stop then Start restarts the 500 ms countdown, so quick moves across several controls
        ' show only the last hint.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
    End If
End Sub

Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
    On Error Resume Next
    ' Stopped so each scheduled hint is raised once. With the pane as SynchronizingObject,
    ' System.Timers.Timer raises Elapsed on the UI thread.
    oTmrDelayedHint.Stop()
    ' An empty hint, set by mouse moves over the pane itself, shows the generic prompt.
    If sDelayedHint.Length > 0 Then
        RaiseEvent ShowHint(sDelayedHint)
    Else
        RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
    End If
End Sub

Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
    ' Static values are kept across every call, whichever control calls; they start at 0, so the
    ' first call at (0, 0) returns False.
    Static lastX As Integer
    Static lastY As Integer
    ' (-1, -1) always returns True and does not update the stored position.
    If (X = -1) And (Y = -1) Then
        ShowDescription = True
    Else
        If (lastX = X And lastY = Y) Then
            ShowDescription = False
        Else
            lastX = X
            lastY = Y
            ShowDescription = True
        End If
    End If
End Function

Private Sub ctlPane_General_Offline_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
    ' Places the interval box right after the checkbox and the hours label after the box, so they
    ' read as one line of text.
    txtAutoSave.Left = chkAutomaticallyUpdate.Left + chkAutomaticallyUpdate.Width
    lblLabel1.Left = txtAutoSave.Left + txtAutoSave.Width
End Sub

Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    ClearDescription(e.X, e.Y)
End Sub

Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    On Error Resume Next
    SetHintVariables()
    ' Schedules the generic prompt about 500 ms after load.
    ClearDescription(-1, -1)
End Sub

Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    ' The timer is stopped and released so Elapsed cannot fire on a pane that has been disposed.
    If oTmrDelayedHint IsNot Nothing Then
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Dispose()
        oTmrDelayedHint = Nothing
    End If
End Sub
End Class
