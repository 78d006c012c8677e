' Options pane that loads the AutoText trigger settings from g_oAppSettings_HKCU into checkboxes,
' radio buttons, combo boxes and a checked list, and writes them back in SaveOptions, so
' InitOptions must run before the user edits anything. The chkAutoText checkbox gates the enabled
' state of every other setting control. Hints reach the host through ShowHint: focusing a control
' raises it at once, while mouse movement goes through SetDelayedHint, which records the pointer
' position via ShowDescription and restarts a 500 ms timer whenever the pending hint text changes.
' Moving over the pane background queues an empty hint, which the timer turns into a generic
' prompt.
Partial Friend Class ctlPane_CodingTools_AutoText

    Public Event ShowHint(ByVal HintMsg As String)
    Public Event RestartInfoChanged(ByVal NeedRestart As Boolean)

    ''' <summary>
    ''' Section name for the top-level AutoText values; the per-key settings live in the nested
    ''' sections AutoText\SpaceKey, AutoText\EnterKey and AutoText\AutoTextKeys, which are written
    ''' out literally below.
    ''' </summary>
    Const S_REG_KEY = "AutoText"

    ''' <summary>
    ''' Set by the Space and Enter checkbox and combo handlers, and cleared at the end of
    ''' InitOptions and SaveOptions.
    ''' </summary>
    Dim m_IsDirty As Boolean
    Dim m_bCanRaise As Boolean

    Public Sub InitOptions()
        m_bCanRaise = False
        With g_oAppSettings_HKCU
            ' Flags are stored as integers and read back as nonzero meaning checked; the third
            ' argument is the default used when no value exists, so AutoText starts enabled.
            chkAutoText.Checked = CInt(.GetSetting(S_REG_KEY, "EnableAutoText", 1)) <> 0
            RadioButton1.Checked = CInt(.GetSetting(S_REG_KEY, "UseShiftTab", 1)) <> 0
            ' Only UseShiftTab is persisted; the second radio button, which per its hint selects
            ' two consecutive periods as the trigger, is always loaded as its inverse.
            RadioButton2.Checked = Not RadioButton1.Checked

            chkSpace.Checked = CInt(.GetSetting(S_REG_KEY, "EnableSpaceKey", 1)) <> 0
            ' The modifier choice is stored as the combo's text, defaulting to No Modifier, rather
            ' than as an item index.
            cmbSpace.Text = CStr(.GetSetting("AutoText\SpaceKey", "SpaceWith", "No Modifier"))

            chkEnter.Checked = CInt(.GetSetting(S_REG_KEY, "EnableEnterKey", 1)) <> 0
            cmbEnter.Text = CStr(.GetSetting("AutoText\EnterKey", "EnterWith", "No Modifier"))

            ' Item indexes 0 to 12 must match the order of items in chkKeys and the key names used
            ' in SaveOptions; Up and Down default to off, and the punctuation and operator keys
            ' default to on.
            chkKeys.SetItemChecked(0, CBool(.GetSetting("AutoText\AutoTextKeys", "Up", 0)))
            chkKeys.SetItemChecked(1, CBool(.GetSetting("AutoText\AutoTextKeys", "Down", 0)))
            chkKeys.SetItemChecked(2, CBool(.GetSetting("AutoText\AutoTextKeys", "Period", 1)))
            chkKeys.SetItemChecked(3, CBool(.GetSetting("AutoText\AutoTextKeys", "Comma", 1)))
            chkKeys.SetItemChecked(4, CBool(.GetSetting("AutoText\AutoTextKeys", "RoundBracketOpen", 1)))
            chkKeys.SetItemChecked(5, CBool(.GetSetting("AutoText\AutoTextKeys", "RoundBracketClose", 1)))
            chkKeys.SetItemChecked(6, CBool(.GetSetting("AutoText\AutoTextKeys", "SquareBracketOpen", 1)))
            chkKeys.SetItemChecked(7, CBool(.GetSetting("AutoText\AutoTextKeys", "SquareBracketClose", 1)))
            chkKeys.SetItemChecked(8, CBool(.GetSetting("AutoText\AutoTextKeys", "Plus", 1)))
            chkKeys.SetItemChecked(9, CBool(.GetSetting("AutoText\AutoTextKeys", "Minus", 1)))
            chkKeys.SetItemChecked(10, CBool(.GetSetting("AutoText\AutoTextKeys", "Multiply", 1)))
            chkKeys.SetItemChecked(11, CBool(.GetSetting("AutoText\AutoTextKeys", "Slash", 1)))
            chkKeys.SetItemChecked(12, CBool(.GetSetting("AutoText\AutoTextKeys", "Backslash", 1)))

            chkEnableInComments.Checked = CInt(.GetSetting(S_REG_KEY, "AllowInComments", 0)) <> 0
        End With
        ' Assigning Checked above fires chkSpace_CheckedChanged and chkEnter_CheckedChanged
        ' whenever the value changes, and those handlers set m_IsDirty, so the flag is reset only
        ' after every control has been loaded.
        m_IsDirty = False
        m_bCanRaise = True
    End Sub

    Public Sub SaveOptions()
        With g_oAppSettings_HKCU
            ' IIf returns Object, so each flag is written as a boxed 1 or 0, matching the integer
            ' form that InitOptions reads.
            .SaveSetting(S_REG_KEY, "EnableAutoText", IIf(chkAutoText.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "UseShiftTab", IIf(RadioButton1.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EnableSpaceKey", IIf(chkSpace.Checked, 1, 0))
            .SaveSetting("AutoText\SpaceKey", "SpaceWith", cmbSpace.Text)
            .SaveSetting(S_REG_KEY, "EnableEnterKey", IIf(chkEnter.Checked, 1, 0))
            .SaveSetting("AutoText\EnterKey", "EnterWith", cmbEnter.Text)

            ' Uses the same index-to-name mapping as InitOptions; reordering the chkKeys items
            ' without changing both lists would store each flag under another key.
            .SaveSetting("AutoText\AutoTextKeys", "Up", IIf(chkKeys.GetItemChecked(0), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "Down", IIf(chkKeys.GetItemChecked(1), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "Period", IIf(chkKeys.GetItemChecked(2), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "Comma", IIf(chkKeys.GetItemChecked(3), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "RoundBracketOpen", IIf(chkKeys.GetItemChecked(4), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "RoundBracketClose", IIf(chkKeys.GetItemChecked(5), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "SquareBracketOpen", IIf(chkKeys.GetItemChecked(6), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "SquareBracketClose", IIf(chkKeys.GetItemChecked(7), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "Plus", IIf(chkKeys.GetItemChecked(8), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "Minus", IIf(chkKeys.GetItemChecked(9), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "Multiply", IIf(chkKeys.GetItemChecked(10), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "Slash", IIf(chkKeys.GetItemChecked(11), 1, 0))
            .SaveSetting("AutoText\AutoTextKeys", "Backslash", IIf(chkKeys.GetItemChecked(12), 1, 0))

            .SaveSetting(S_REG_KEY, "AllowInComments", IIf(chkEnableInComments.Checked, 1, 0))
        End With
        m_IsDirty = False
    End Sub

    Public Sub NeedMessage()
    End Sub

#Region " Global UI Events "
    Private Sub chkAutoText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoText.CheckedChanged
        ' Master switch: every other setting control follows it, and each combo also needs its own
        ' checkbox. For example, AutoText on and Space off leaves cmbSpace disabled while chkSpace
        ' stays clickable.
        Dim bEnabled As Boolean = chkAutoText.Checked
        RadioButton1.Enabled = bEnabled
        RadioButton2.Enabled = bEnabled
        chkKeys.Enabled = bEnabled
        chkEnableInComments.Enabled = bEnabled
        chkSpace.Enabled = bEnabled
        chkEnter.Enabled = bEnabled
        cmbSpace.Enabled = bEnabled And chkSpace.Checked
        cmbEnter.Enabled = bEnabled And chkEnter.Checked

    End Sub

    Private Sub chkSpace_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSpace.CheckedChanged
        ' And on two Booleans is a logical AND here, so the combo is usable only when both the key
        ' checkbox and the master switch are checked.
        cmbSpace.Enabled = (chkSpace.Checked And chkAutoText.Checked)
        m_IsDirty = True
    End Sub

    Private Sub chkEnter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnter.CheckedChanged
        cmbEnter.Enabled = (chkEnter.Checked And chkAutoText.Checked)
        m_IsDirty = True
    End Sub

    Private Sub cmbSpace_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSpace.SelectedValueChanged
        m_IsDirty = True
    End Sub

    Private Sub cmbEnter_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEnter.SelectedValueChanged
        m_IsDirty = True
    End Sub

    Private Sub chkAutoText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoText.Enter
        ' Keyboard focus shows the hint immediately, bypassing the delay timer used for mouse
        ' movement.
        RaiseEvent ShowHint(sHintchkAutoText)
    End Sub

    Private Sub chkSpace_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSpace.Enter
        RaiseEvent ShowHint(sHintchkSpace)
    End Sub

    Private Sub chkEnter_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnter.Enter
        RaiseEvent ShowHint(sHintchkEnter)
    End Sub

    Private Sub cmbSpace_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSpace.Enter
        RaiseEvent ShowHint(sHintcmbSpace)
    End Sub

    Private Sub cmbEnter_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEnter.Enter
        RaiseEvent ShowHint(sHintcmbEnter)
    End Sub

    Private Sub chkKeys_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkKeys.Enter
        RaiseEvent ShowHint(sHintchkKeys)
    End Sub

    Private Sub chkEnableInComments_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableInComments.Enter
        RaiseEvent ShowHint(sHintchkEnableInComments)
    End Sub


    ''' <summary>
    ''' The timer's SynchronizingObject is the pane, so Elapsed, and the ShowHint raised from it,
    ''' run on the UI thread.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Hint text waiting for the timer; it is Nothing until the first SetDelayedHint call, after
    ''' which an empty string stands for the generic prompt.
    ''' </summary>
    Private sDelayedHint As String

    ''' <summary>
    ''' One hint per setting control, filled by SetHintVariables during Load; before that each one
    ''' is Nothing.
    ''' </summary>
    Private sHintRB1, sHintRB2, sHintchkAutoText, sHintchkSpace, sHintchkEnter, sHintcmbSpace, sHintcmbEnter, sHintchkKeys, sHintchkEnableInComments As String
    Private Sub SetHintVariables()
        sHintRB1 = "With this option checked, you may use 'Shift+Tab' as AutoText trigger."
        sHintRB2 = "With this option checked, the AutoText trigger will be considered two consecutive period ('.') characters."
        sHintchkAutoText = "Check this option in order to turn on the AutoText feature."
        sHintchkSpace = "Check to enable Space as a trigger key for the AutoText."
        sHintchkEnter = "Check this to enable Enter as a trigger key for the AutoText."
        sHintcmbSpace = "Specify whether 'Space' should be considered a trigger key only in combination with Ctrl or Shift keys."
        sHintcmbEnter = "Specify whether 'Enter' should be considered a trigger key only in combination with 'Ctrl' or 'Shift'."
        sHintchkKeys = "Use this list to select other keys that can be used as AutoText triggers."
        sHintchkEnableInComments = "Check this option in order to make AutoText available inside comment blocks."
    End Sub

    'Tooltips for controls
    Private Sub chkAutoText_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAutoText.MouseMove
        ' e.X and e.Y are relative to the control that raised MouseMove, so ShowDescription
        ' compares positions from different controls, each in its own coordinates.
        SetDelayedHint(e.X, e.Y, sHintchkAutoText)
    End Sub

    Private Sub chkSpace_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkSpace.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkSpace)
    End Sub

    Private Sub chkEnter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnter.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnter)
    End Sub

    Private Sub cmbSpace_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbSpace.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbSpace)
    End Sub

    Private Sub cmbEnter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbEnter.MouseMove
        SetDelayedHint(e.X, e.Y, sHintcmbEnter)
    End Sub

    Private Sub chkKeys_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkKeys.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkKeys)
    End Sub

    Private Sub chkEnableInComments_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableInComments.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableInComments)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' An empty hint makes the timer show the generic prompt, so moving off the setting
        ' controls onto the pane background resets the hint area after the delay.
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' ShowDescription runs first on every call and records the position as a side effect; the
        ' call exits here only when the pointer has not moved and the hint is unchanged.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        ' VB string comparison treats Nothing as "", so the first empty hint is let through
        ' explicitly and starts the timer.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then

            ' The timer restarts only when the hint text changes, so moving within one control
            ' does not keep pushing its hint back, while crossing to another control restarts the
            ' 500 ms countdown.
            sDelayedHint = sHint
            ' The timer is created on first use, and SynchronizingObject is assigned before the
            ' first Start.
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop followed by Start resets the countdown, so the hint appears 500 ms after the
            ' last change of hint text.
            oTmrDelayedHint.Stop()

            oTmrDelayedHint.Start()

        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' System.Timers.Timer repeats by default, so stopping here makes each Start produce a
        ' single Elapsed; with On Error Resume Next, an error in a ShowHint handler is not raised
        ' out of this callback.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

#End Region

    Dim m_OldX As Integer
    Dim m_OldY As Integer
    ''' <summary>
    ''' Returns True for the (-1, -1) pair without recording it, False when X and Y equal the last
    ''' recorded position, and otherwise stores the new position and returns True. The stored
    ''' position starts at (0, 0), so a first move exactly at 0,0 counts as unmoved.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf m_OldX = X And m_OldY = Y Then
            ShowDescription = False
        Else
            m_OldX = X
            m_OldY = Y
            ShowDescription = True
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ' With (-1, -1), ShowDescription reports a move, and because sDelayedHint is still
        ' Nothing, the empty hint is stored and the timer started, so the generic prompt appears
        ' about 500 ms after load.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            ' Stopping and disposing the timer keeps Elapsed from firing into a disposed pane;
            ' clearing the field means a later SetDelayedHint would create a fresh timer.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The radio buttons follow the same pattern as the other controls: an immediate hint on focus
    ''' and a delayed hint on mouse movement.
    ''' </summary>
    Private Sub RadioButton1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.Enter
        RaiseEvent ShowHint(sHintRB1)
    End Sub

    Private Sub RadioButton1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RadioButton1.MouseMove
        SetDelayedHint(e.X, e.Y, sHintRB1)
    End Sub

    Private Sub RadioButton2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.Enter
        RaiseEvent ShowHint(sHintRB2)
    End Sub

    Private Sub RadioButton2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RadioButton2.MouseMove
        SetDelayedHint(e.X, e.Y, sHintRB2)
    End Sub
End Class
