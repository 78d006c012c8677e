' Options pane for toolbar and main-menu visibility. InitOptions loads six check boxes from the
' per-user settings store, and SaveOptions writes them back as 1 or 0 under the same section and
' value names. While the pane is open, each check box gives its hint text to the parent through
' ShowHint. Focusing a box raises the hint at once. Hovering goes through SetDelayedHint, which
' restarts one shared 500 ms timer whose Elapsed handler raises the pending text held in
' sDelayedHint. Moving over the pane's own surface queues an empty hint, which makes the timer
' show a generic prompt instead.
#Region "Imports "

#End Region

Friend Class ctlPane_Interface_Toolbar

#Region "Events "
    ''' <summary>
    ''' The parent form decides where the text appears; this pane only supplies it, either at once
    ''' on focus or after the delay timer.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String) 'Used to raise an Event to the parent form.
#End Region

#Region "Variables"
    ''' <summary>
    ''' Shadows hides any inherited member of this name, so reads and writes here use this section;
    ''' SaveRestoreCSVisibility is kept under Settings instead.
    ''' </summary>
    Private Shadows Const S_REG_KEY As String = "Settings\Toolbars" 'Settings.
#End Region

#Region "Public Void"
    Public Sub InitOptions()
        ' Checked is Boolean, so any nonzero stored value reads as checked; the default is 1 here
        ' and for ShowWindows and 0 for the rest, so a fresh profile starts with those two boxes
        ' checked.
        Me.chkSaveRestore.Checked = CInt(g_oAppSettings_HKCU.GetSetting("Settings", "SaveRestoreCSVisibility", 1))
        Me.chkEnableChangeNT.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowChangeNT", 0))
        Me.chkEnableBulkCR.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowBulkCR", 0))
        Me.chkEnableNSM.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowNSM", 0))
        Me.chkEnableWindows.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowWindows", 1))
        Me.chkEnableLN.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowLN", 0))
    End Sub

    Public Sub SaveOptions()
        ' Section and value names must match InitOptions exactly, or saved choices will not be
        ' read back.
        g_oAppSettings_HKCU.SaveSetting("Settings", "SaveRestoreCSVisibility", CInt(IIf(Me.chkSaveRestore.Checked, 1, 0)))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowChangeNT", CInt(IIf(Me.chkEnableChangeNT.Checked, 1, 0)))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowBulkCR", CInt(IIf(Me.chkEnableBulkCR.Checked, 1, 0)))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowNSM", CInt(IIf(Me.chkEnableNSM.Checked, 1, 0)))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowWindows", CInt(IIf(Me.chkEnableWindows.Checked, 1, 0)))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowLN", CInt(IIf(Me.chkEnableLN.Checked, 1, 0)))
    End Sub
#End Region

    ' Hints 

#Region "Private Declarations"
    ''' <summary>
    ''' Created on first use in SetDelayedHint and shared by all check boxes, so only one pending
    ''' hint exists at a time.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Text the next Elapsed will raise, where an empty string selects the generic prompt; it
    ''' starts as Nothing, which String.Equals treats as different from an empty string.
    ''' </summary>
    Private sDelayedHint As String

    Private sHintchkSaveRestore As String
    Private sHintchkEnableChangeNT As String
    Private sHintchkEnableBulkCR As String
    Private sHintchkEnableNSM As String
    Private sHintchkEnableWindows As String
    Private sHintchkEnableLN As String

#Region "Mouse actions"
    ''' <summary>
    ''' Called from Me_Load; until then every hint field is Nothing.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintchkSaveRestore = "CodeSMART toolbars can be visible even of the addin is not loaded (toolbars are maintained by Visual Studio). Since this feature may be confusing, it can be configured here."
        sHintchkEnableChangeNT = "Check in order to show the 'Change Name and Text' entry in CodeSMART main menu."
        sHintchkEnableBulkCR = "Check in order to show the 'Bulk Controls Renamer' entry in CodeSMART main menu."
        sHintchkEnableNSM = "Check in order to show the 'Naming Standards Manager' entry in CodeSMART main menu."
        sHintchkEnableWindows = "Check in order to show the 'Windows Layouts Manager' entry in CodeSMART main menu."
        sHintchkEnableLN = "Check in order to show the 'Insert/Remove Line Numbers' entries in CodeSMART main menu."
    End Sub
#End Region

#Region "Private Handles"
    ''' <summary>
    ''' e.X and e.Y are relative to the control that raised the event, so positions from different
    ''' check boxes are compared in the same last-position fields.
    ''' </summary>
    Private Sub chkEnableChangeNT_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableChangeNT.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableChangeNT)
    End Sub
    Private Sub chkEnableBulkCR_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableBulkCR.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableBulkCR)
    End Sub
    Private Sub chkEnableNSM_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableNSM.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableNSM)
    End Sub
    Private Sub chkEnableWindows_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableWindows.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableWindows)
    End Sub
    Private Sub chkSaveRestore_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkSaveRestore.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkSaveRestore)
    End Sub

    ''' <summary>
    ''' Focus changes show the hint immediately, without the timer.
    ''' </summary>
    Private Sub chkEnableLN_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableLN.Enter
        RaiseEvent ShowHint(sHintchkEnableLN)
    End Sub
    Private Sub chkEnableLN_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableLN.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableLN)
    End Sub
    Private Sub chkEnableChangeNT_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableChangeNT.Enter
        RaiseEvent ShowHint(sHintchkEnableChangeNT)
    End Sub
    Private Sub chkEnableBulkCR_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableBulkCR.Enter
        RaiseEvent ShowHint(sHintchkEnableBulkCR)
    End Sub
    Private Sub chkEnableNSM_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableNSM.Enter
        RaiseEvent ShowHint(sHintchkEnableNSM)
    End Sub
    Private Sub chkEnableWindows_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableWindows.Enter
        RaiseEvent ShowHint(sHintchkEnableWindows)
    End Sub
    Private Sub chkSaveRestore_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSaveRestore.Enter
        RaiseEvent ShowHint(sHintchkSaveRestore)
    End Sub
#End Region

#Region "Delayed Hint"
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' An empty sHint asks for the generic prompt.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Or does not short-circuit, so ShowDescription always runs and records the position, but
        ' the whole test comes down to the hint text changing; for example, moving within
        ' chkEnableNSM keeps the same text and leaves the timer running, while moving onto the
        ' pane background changes it to empty and restarts it.
        If (ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint)) AndAlso Not String.Equals(sHint, sDelayedHint) Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' Elapsed then runs on this control's UI thread, so ShowHint handlers can update
                ' controls directly.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start resets the countdown, so the hint appears 500 ms after the last text
            ' change.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' The timer otherwise repeats, so stopping here makes each Start produce a single Elapsed.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub


    Private iLastX As Integer
    Private iLastY As Integer

    ''' <summary>
    ''' Filters repeated MouseMove reports at an unchanged position, so only real movement or a
    ''' changed hint can restart the hint. (-1, -1) always passes and is not stored as the last
    ''' position.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            ' Only an unchanged position is filtered; any other position replaces the stored one.
            If iLastX = X And iLastY = Y Then
                ShowDescription = False
            Else
                iLastX = X
                iLastY = Y
                ShowDescription = True
            End If
        End If
    End Function
#End Region

#End Region

    ''' <summary>
    ''' The pane's own surface carries no hint, so moving over it queues the generic prompt.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next

        SetHintVariables()
        ' (-1, -1) passes ShowDescription without being stored, and because sDelayedHint starts as
        ' Nothing the empty hint counts as a change, so the prompt appears about 500 ms after
        ' Load.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            ' Clearing a WithEvents field also detaches its Elapsed handler.
            oTmrDelayedHint = Nothing
        End If
    End Sub

End Class
