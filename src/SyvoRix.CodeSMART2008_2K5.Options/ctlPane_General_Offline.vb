' A settings pane that loads, shows and stores the offline database options under one per-user
' settings key: the database folder, automatic updating, the confirmation prompt and the update
' interval in hours. InitOptions fills the controls and records the load-time folder and
' auto-update state. SaveOptions compares against those values, so InitOptions has to run first;
' otherwise the path is always marked as set by the user. Whenever the folder label text changes,
' ValidateOffline refreshes a status line. Focus handlers raise ShowHint at once, while mouse-move
' handlers raise it through a 500 ms timer that runs on the pane's thread.
Imports System.Timers
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports SyvoRix.CodeSMART2008_2K5.Utility

Friend Class ctlPane_General_Offline

    'Standard Reg keys
    Private Const S_REG_KEY As String = "Databases\Offline" '- Do not use slash "\" at beginning of construct.

    ''' <summary>
    ''' ValidateOffline picks one of these two status texts for lblDBStatus.
    ''' </summary>
    Private Const S_NOFILE As String = "Status: This folder does not contain the offline databases."
    Private Const S_YESFILE As String = "Status: This folder contains the offline databases."

    ''' <summary>
    ''' Folder shown when InitOptions finished. cmdUpdate_Click writes it back to the settings after
    ''' a manual update, so the stored path returns to this value.
    ''' </summary>
    Private m_sPath As String = ""
    ''' <summary>
    ''' Auto-update check state at load. SaveOptions compares against it to set
    ''' m_bUpdateModeChanged.
    ''' </summary>
    Private m_UseAutoUpdate_OldValue As Boolean

    Private m_bUpdateModeChanged As Boolean
    ''' <summary>
    ''' Stored folder as found at load, with a trailing backslash added, or the default written
    ''' then. SaveOptions compares the saved label against it, ignoring case.
    ''' </summary>
    Private m_sInitialRegSetting As String = ""

    ''' <summary>
    ''' Carries the explanatory text for the control that has focus or is under the mouse, or a
    ''' general prompt.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

    Public Sub InitOptions()

        Dim sDefBinPath As String = ""
        Dim oCsDocs As CyvaTor.CSuppGlobal

        sDefBinPath = ""
        Dim sDefPath As String = ""
        Dim sPath As String = ""

        oCsDocs = New CyvaTor.CSuppGlobalClass
        ' The default folder is the documents folder reported by CSuppGlobal plus
        ' Databases\Offline\, always ending in a backslash.
        sDefPath = oCsDocs.MyCsDocsFolder & "Databases\Offline\"
        oCsDocs = Nothing

        '- Offline Databases folder
        Me.m_sInitialRegSetting = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "OfflineDbPath", "")).Trim

        ' Normalises a stored value such as "D:\Db" to "D:\Db\", the same form the folder browser
        ' produces.
        If m_sInitialRegSetting.Length > 0 AndAlso Not m_sInitialRegSetting.EndsWith("\") Then m_sInitialRegSetting += "\"

        If m_sInitialRegSetting.Length > 0 Then
            Me.lblOfflinePath.Text = m_sInitialRegSetting
        Else
            ' With nothing stored, the default is shown, created if missing, and saved at once. It
            ' is saved even when creation failed, because that error is only reported.
            Me.lblOfflinePath.Text = sDefPath
            If System.IO.Directory.Exists(sDefPath) = False Then
                Try
                    System.IO.Directory.CreateDirectory(sDefPath)
                Catch ex As System.Exception
                    MsgBox("Could not create offline databases location. Tried and failed creating folder: '" & sDefPath & "'" & vbCrLf & vbCrLf & "Error message: " & ex.Message, MsgBoxStyle.Critical, "CodeSMART")
                End Try
            End If
            g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "OfflineDbPath", sDefPath)
            Me.m_sInitialRegSetting = sDefPath
        End If

        ' Sets the status for the folder just shown.
        Me.ValidateOffline()

        'Update settings
        Me.chkAutomaticallyUpdate.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "UseAutomaticalUpdate", 1)) <> 0
        Me.chkAskFor.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "AskForConfirmation", 1)) <> 0

        ' The interval is loaded as text with a default of "48". It is range-checked only when the
        ' box loses focus.
        Me.txtAutoSave.Text = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "UpdateInterval", "48")).Trim

        ' Runs the click handler directly so the dependent controls are enabled or disabled to
        ' match the loaded check state.
        Me.chkAutomaticallyUpdate_Click(Nothing, Nothing)
        Me.m_UseAutoUpdate_OldValue = Me.chkAutomaticallyUpdate.Checked
        Me.m_sPath = lblOfflinePath.Text


    End Sub

    ''' <summary>
    ''' Writes every option. OfflineDbPathSetByUser is written as "Yes" only when the saved path
    ''' differs from the load-time setting, ignoring case; "C:\A\" against "c:\a\" leaves it alone.
    ''' It is never reset here.
    ''' </summary>
    Public Sub SaveOptions()
        Dim sPath As String = ""

        sPath = lblOfflinePath.Text.Trim
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "OfflineDbPath", sPath)
        If m_sInitialRegSetting.ToLower <> sPath.ToLower Then
            g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "OfflineDbPathSetByUser", "Yes")
        End If

        '- Update Settings
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "UseAutomaticalUpdate", IIf(chkAutomaticallyUpdate.Checked, 1, 0))

        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "AskForConfirmation", IIf(chkAskFor.Checked, 1, 0))

        ' Saves the text as typed. The Leave handler normally keeps it between 1 and 96.
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "UpdateInterval", txtAutoSave.Text.Trim)

        ' True only when the check state differs from the load value. Repeated saves all compare
        ' against that same load value.
        Me.m_bUpdateModeChanged = m_UseAutoUpdate_OldValue <> chkAutomaticallyUpdate.Checked

    End Sub

    Public ReadOnly Property OfflineDBPath() As String
        Get
            ' May return a folder chosen in the browser that has not been saved yet.
            Return lblOfflinePath.Text
        End Get
    End Property

    Public ReadOnly Property UpdateModeChanged() As Boolean
        Get
            Return Me.m_bUpdateModeChanged
        End Get

    End Property

    ''' <summary>
    ''' Interval box, its label and the confirmation option are usable only while automatic updating
    ''' is checked. InitOptions also calls this handler with Nothing arguments.
    ''' </summary>
    Private Sub chkAutomaticallyUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutomaticallyUpdate.Click
        Dim bEnabled As Boolean = chkAutomaticallyUpdate.Checked

        txtAutoSave.Enabled = bEnabled
        lblLabel1.Enabled = bEnabled
        chkAskFor.Enabled = bEnabled

    End Sub

    Private Sub txtAutoSave_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAutoSave.Enter
        RaiseEvent ShowHint(Me.sHinttxtAutoSave)
        ' Selecting the whole value lets typed digits replace it.
        txtAutoSave.SelectAll()
    End Sub

    Private Sub txtAutoSave_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAutoSave.Leave
        ' Non-numeric text becomes "0" when CInt fails, and the range check then turns it into
        ' "48". "120" also becomes "48". "12.5" passes IsNumeric, lies within 1 to 96, and is
        ' kept.
        If Not IsNumeric(txtAutoSave.Text) Then
            Dim iValue As Integer = 0

            Try
                iValue = CInt(txtAutoSave.Text)
            Catch
                ' Do nothing
            End Try

            txtAutoSave.Text = iValue.ToString
        End If

        If CDbl(txtAutoSave.Text) < 1 Or CDbl(txtAutoSave.Text) > 96 Then
            txtAutoSave.Text = "48"
        End If
    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        ' With errors resumed, a failing update still reaches the line that restores the stored
        ' path, and the failure is read from Err.
        On Error Resume Next
        If lblOfflinePath.Text.Trim.Length > 0 Then
            ' Saves the shown folder before the update call, which receives the settings object.
            ' Afterwards the load-time folder is put back.
            g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "OfflineDbPath", lblOfflinePath.Text.Trim)
            g_oDbServer.UpdateOfflineDatabases(g_oAppSettings_HKCU)
            Dim sUpdateError As String = ""
            ' Err holds the last failing statement since the handler began, so a failed save above
            ' is reported too.
            If Err.Number <> 0 Then sUpdateError = Err.Description & " "
            ' Restores the folder recorded by InitOptions, not the one just used.
            g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "OfflineDbPath", m_sPath)

            If sUpdateError.Length > 0 Then
                MsgBox("Update offline databases operation failed." & vbCrLf & vbCrLf & "Error message: " & sUpdateError, MsgBoxStyle.Critical, "CodeSMART")
            Else
                MsgBox("Update offline databases operation - done.", MsgBoxStyle.Information, "CodeSMART")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reports the folder as containing the databases when either Personal.mdb or Team.mdb exists
    ''' there. A trailing backslash is added first, so "D:\Db" checks "D:\Db\Personal.mdb".
    ''' </summary>
    Private Sub ValidateOffline()
        Dim sDir As String = ""

        sDir = lblOfflinePath.Text.Trim

        If Not sDir.EndsWith("\") Then sDir += "\"

        If System.IO.File.Exists(sDir & "Personal.mdb") OrElse System.IO.File.Exists(sDir & "Team.mdb") Then
            lblDBStatus.Text = S_YESFILE
        Else
            lblDBStatus.Text = S_NOFILE
        End If

    End Sub

    Private Sub chkAutomaticallyUpdate_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutomaticallyUpdate.Enter
        RaiseEvent ShowHint(sHintchkAutomaticallyUpdate)
    End Sub

    Private Sub chkAskFor_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAskFor.Enter
        RaiseEvent ShowHint(sHintchkAskFor)
    End Sub

    Private Sub cmdUpdate_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Enter
        RaiseEvent ShowHint(sHintcmdUpdate)
    End Sub

    Private Sub llbOffLinePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles llbOffLinePath.Click
        Dim oBff As CyvaTor.CBrowseForFolderEx
        Dim sPath As String = ""

        Try
            oBff = New CyvaTor.CBrowseForFolderExClass
            With oBff
                .InitialPath = Me.lblOfflinePath.Text
                ' If the pane has no parent form, the exception lands in the Catch below.
                .HWndOwner = Me.ParentForm.Handle.ToInt32
                .DialogTitle = "Please select below the location of the offline databases"
                .Flags = CyvaTor.EBrowseForFolderFlags.eBrowseForFolderFlag_ReturnOnlyFSDirs

                ' A cancelled dialog or an empty selection leaves the label unchanged. A chosen
                ' folder gets a trailing backslash.
                If .Browse Then
                    sPath = .SelectedPath.Trim()
                    If sPath.Length > 0 Then
                        If Not sPath.EndsWith("\") Then sPath += "\"
                        Me.lblOfflinePath.Text = sPath
                        ' Setting the label text already triggers ValidateOffline through
                        ' TextChanged, so the status is refreshed by both.
                        Me.ValidateOffline()
                    End If
                End If

            End With
        Catch exp As Exception
            Globals.Utils.ExceptionMessage("Exception while locating the offline databases.", exp)

        End Try
        oBff = Nothing

    End Sub

    Private Sub llbOffLinePath_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles llbOffLinePath.Enter
        RaiseEvent ShowHint(sHintllbOffLinePath)
    End Sub

    Private Sub lblOfflinePath_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOfflinePath.TextChanged
        Try
            ' Exceptions from validation are ignored, so setting the label text never fails.
            Me.ValidateOffline()

        Catch ex As Exception
            ' Do nothing

        End Try
    End Sub

#Region "delayed hint description"

    ''' <summary>
    ''' The SynchronizingObject is the pane, so Elapsed runs on the UI thread and ShowHint handlers
    ''' raised from it run there too.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Hint waiting for the timer. It is Nothing until the first SetDelayedHint, which Me_Load
    ''' causes.
    ''' </summary>
    Private sDelayedHint As String

    Private sHinttxtAutoSave As String
    Private sHintchkAutomaticallyUpdate As String
    Private sHintchkAskFor As String
    Private sHintcmdUpdate As String
    Private sHintllbOffLinePath As String

    ''' <summary>
    ''' Called from Me_Load. Until then the hint fields are Nothing.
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


    ''' <summary>
    ''' Queues an empty hint, which the timer turns into the general prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' The same hint at an unchanged position is ignored, and ShowDescription records each new
    ''' position. The timer restarts only when the hint text changes, so moving within one control
    ''' never restarts it. Coordinates are relative to whichever control sent them.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        'a repeated hint is ignored if X,Y have not changed
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        If Not String.Equals(sHint, sDelayedHint) Then
            sDelayedHint = sHint
            ' The timer is created once. SynchronizingObject makes Elapsed run on the pane's
            ' thread.
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            ' Stop then Start resets the countdown, so a hint appears 500 ms after the last
            ' change.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If


    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping here makes each start a single shot.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

    'changes in the hint only take effect, if X,Y change, this way a description language change will only be done
    'if the user moves in the pane. (needed if you start up the form, with the mouse pointer already in the pane)
    'once an hint has been shown, it will stay as long as you haven't moved the mouse in the pane, that will at least
    'bring up the above displayed text.
    Private m_iLastX As Integer
    Private m_iLastY As Integer

    ''' <summary>
    ''' (-1,-1) always returns True and records nothing. Otherwise it returns True only for a
    ''' position different from the last recorded one, and records it. With (10,5) recorded, another
    ''' (10,5) gives False, while (11,5) gives True and is stored.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            If m_iLastX = X And m_iLastY = Y Then
                ShowDescription = False
            Else
                m_iLastX = X
                m_iLastY = Y
                ShowDescription = True
            End If
        End If
    End Function

#End Region

#Region "Layout management"
    Private Sub ctlPane_General_Offline_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        ' Places the interval box right after the checkbox and its unit label right after the box,
        ' so they stay adjacent if widths change.
        Me.txtAutoSave.Left = Me.chkAutomaticallyUpdate.Left + Me.chkAutomaticallyUpdate.Width
        Me.lblLabel1.Left = Me.txtAutoSave.Left + Me.txtAutoSave.Width
    End Sub


#End Region

#Region "Form/control"

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Moving over empty pane area replaces any hint with the general prompt.
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        Me.SetHintVariables()
        ' Queues the general prompt, which shows 500 ms after load.
        Me.ClearDescription(-1, -1)

    End Sub

#End Region


End Class
