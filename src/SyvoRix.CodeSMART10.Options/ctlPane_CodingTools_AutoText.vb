''' <summary>
''' Options pane for the AutoText settings. InitOptions copies stored values from the per-user
''' settings object GlobalTypes.g_oAppSettings_HKCU into the controls, and SaveOptions writes the
''' controls back under the same section and value names, so the two must be kept in step. Control
''' handlers keep the dependent controls enabled or disabled and set m_IsDirty when the user edits a
''' value. Help text reaches the host through ShowHint. It is raised at once when a control gains
''' focus, or after a 500 ms pause through a timer when the mouse moves over a control.
''' SetHintVariables, run from Load, fills the hint strings that the handlers send.
''' </summary>
Friend Class ctlPane_CodingTools_AutoText
    Public Event ShowHint(ByVal HintMsg As String)
    Public Event RestartInfoChanged(ByVal NeedRestart As Boolean)
    Private Const S_REG_KEY As String = "AutoText"
    ''' <summary>
    ''' Set True by the Space and Enter check box and combo handlers and cleared at the end of
    ''' InitOptions and SaveOptions, so it tracks edits made since the last load or save.
    ''' </summary>
    Private m_IsDirty As Boolean
    Private m_bCanRaise As Boolean


    Public Sub InitOptions()
        m_bCanRaise = False
        With GlobalTypes.g_oAppSettings_HKCU
            ' Stored flags are integers; CInt then CBool turns any nonzero value into Checked.
            ' Setting Checked here can fire chkAutoText_CheckedChanged, which brings the enabled
            ' state of the dependent controls in line with the loaded value.
            chkAutoText.Checked = CBool(CInt(.GetSetting(S_REG_KEY, "EnableAutoText", 1)))
            RadioButton1.Checked = CBool(CInt(.GetSetting(S_REG_KEY, "UseShiftTab", 1)))
            ' Only RadioButton1 has a stored value; the two buttons are exclusive, so RadioButton2
            ' is set as its opposite.
            RadioButton2.Checked = Not RadioButton1.Checked
            chkSpace.Checked = CBool(CInt(.GetSetting(S_REG_KEY, "EnableSpaceKey", 1)))
            ' The combo text is read from the AutoText\SpaceKey subsection rather than from
            ' AutoText itself, and the stored string is assigned as it stands.
            cmbSpace.Text = CStr(.GetSetting("AutoText\SpaceKey", "SpaceWith", "No Modifier"))

            chkEnter.Checked = CBool(CInt(.GetSetting(S_REG_KEY, "EnableEnterKey", 1)))
            cmbEnter.Text = CStr(.GetSetting("AutoText\EnterKey", "EnterWith", "No Modifier"))

            ' List items are addressed by position: index 0 is Up through index 12 Backslash.
            ' SaveOptions uses the same indices, so reordering the list's items would attach
            ' stored values to different keys.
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

            chkEnableInComments.Checked = CBool(CInt(.GetSetting(S_REG_KEY, "AllowInComments", 0)))
        End With
        ' Assigning the check boxes above can fire CheckedChanged handlers that set m_IsDirty, so
        ' it is reset only after every control is loaded; a freshly loaded pane then reads as
        ' unchanged.
        m_IsDirty = False
        m_bCanRaise = True
    End Sub


    Public Sub SaveOptions()
        With GlobalTypes.g_oAppSettings_HKCU
            ' Booleans are written as 1 or 0 to match the CInt/CBool reading in InitOptions.
            .SaveSetting(S_REG_KEY, "EnableAutoText", IIf(chkAutoText.Checked, 1, 0))

            ' RadioButton2 has no value of its own; choosing it saves UseShiftTab as 0, which
            ' InitOptions turns back into RadioButton2 checked.
            .SaveSetting(S_REG_KEY, "UseShiftTab", IIf(RadioButton1.Checked, 1, 0))

            .SaveSetting(S_REG_KEY, "EnableSpaceKey", IIf(chkSpace.Checked, 1, 0))
            ' The combo's current text, not an index, is saved, and InitOptions restores it by
            ' assigning Text.
            .SaveSetting("AutoText\SpaceKey", "SpaceWith", cmbSpace.Text)


            .SaveSetting(S_REG_KEY, "EnableEnterKey", IIf(chkEnter.Checked, 1, 0))
            .SaveSetting("AutoText\EnterKey", "EnterWith", cmbEnter.Text)

            ' Each index here must match the one InitOptions uses for the same value name, or keys
            ' swap settings on the next load.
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

            m_IsDirty = False
        End With
    End Sub


    Public Sub NeedMessage()

    End Sub



    Private Sub chkAutoText_CheckedChanged( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles chkAutoText.CheckedChanged

        ' Turning AutoText off disables every dependent control. The two combos also need their
        ' own check box ticked; for example, AutoText on with Space unticked leaves cmbSpace
        ' disabled.
        RadioButton1.Enabled = chkAutoText.Checked
        RadioButton2.Enabled = chkAutoText.Checked
        chkKeys.Enabled = chkAutoText.Checked
        chkEnableInComments.Enabled = chkAutoText.Checked
        chkSpace.Enabled = chkAutoText.Checked
        chkEnter.Enabled = chkAutoText.Checked
        cmbSpace.Enabled = chkAutoText.Checked AndAlso chkSpace.Checked
        cmbEnter.Enabled = chkAutoText.Checked AndAlso chkEnter.Checked

    End Sub

    Private Sub chkSpace_CheckedChanged( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles chkSpace.CheckedChanged

        ' Same rule as in chkAutoText_CheckedChanged, evaluated from this side so that either
        ' check box can change the combo's state.
        cmbSpace.Enabled = chkSpace.Checked AndAlso chkAutoText.Checked
        m_IsDirty = True
    End Sub

    Private Sub chkEnter_CheckedChanged( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles chkEnter.CheckedChanged

        cmbEnter.Enabled = chkEnter.Checked AndAlso chkAutoText.Checked
        m_IsDirty = True
    End Sub

    Private Sub cmbSpace_SelectedValueChanged( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles cmbSpace.SelectedValueChanged

        m_IsDirty = True
    End Sub

    Private Sub cmbEnter_SelectedValueChanged( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles cmbEnter.SelectedValueChanged

        m_IsDirty = True
    End Sub

    Private Sub chkAutoText_Enter( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles chkAutoText.Enter

        ' Focus shows the hint at once, bypassing the delay timer used for mouse movement.
        RaiseEvent ShowHint(sHintchkAutoText)
    End Sub

    Private Sub chkSpace_Enter( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles chkSpace.Enter

        RaiseEvent ShowHint(sHintchkSpace)
    End Sub

    Private Sub chkEnter_Enter( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles chkEnter.Enter

        RaiseEvent ShowHint(sHintchkEnter)
    End Sub

    Private Sub cmbSpace_Enter( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles cmbSpace.Enter

        RaiseEvent ShowHint(sHintcmbSpace)
    End Sub

    Private Sub cmbEnter_Enter( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles cmbEnter.Enter

        RaiseEvent ShowHint(sHintcmbEnter)

    End Sub

    Private Sub chkKeys_Enter( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles chkKeys.Enter

        RaiseEvent ShowHint(sHintchkKeys)
    End Sub

    Private Sub chkEnableInComments_Enter( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles chkEnableInComments.Enter

        RaiseEvent ShowHint(sHintchkEnableInComments)
    End Sub


    ''' <summary>
    ''' Created on first use in SetDelayedHint and disposed in Me_Disposed; sDelayedHint holds the
    ''' text it sends when it elapses.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String

#Region "Hint texts variables"
    Dim sHintRB1 As String
    Dim sHintRB2 As String
    Dim sHintchkAutoText As String
    Dim sHintchkSpace As String
    Dim sHintchkEnter As String
    Dim sHintcmbSpace As String
    Dim sHintcmbEnter As String
    Dim sHintchkKeys As String
    Dim sHintchkEnableInComments As String

#End Region

    ''' <summary>
    ''' Until this runs from Me_Load, the hint fields are Nothing, so any hint raised earlier
    ''' carries no text.
    ''' </summary>
    Private Sub SetHintVariables()

        sHintRB1 = "With this option checked, you may use 'Shift+Tab' as AutoText trigger."
        sHintRB2 = "With this option checked, the AutoText trigger will be" & _
                    " considered two consecutive period ('.') characters."

        sHintchkAutoText = "Check this option in order to turn on the " & _
                        "AutoText feature."


        sHintchkSpace = "Check to enable Space as a trigger key for the AutoText."

        sHintchkEnter = "Check this to enable Enter as a trigger key for the AutoText."

        sHintcmbSpace = "Specify whether 'Space' should be considered a trigger key " & _
                        "only in combination with Ctrl or Shift keys."

        sHintcmbEnter = "Specify whether 'Enter' should be considered a trigger key " & _
                        "only in combination with 'Ctrl' or 'Shift'."

        sHintchkKeys = "Use this list to select other keys that can be used as" & _
                        " AutoText triggers."

        sHintchkEnableInComments = "Check this option in order to make " & _
                                    "AutoText available inside comment blocks."

    End Sub

    Private Sub chkAutoText_MouseMove( _
    ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAutoText.MouseMove

        ' Coordinates are relative to the control that raised the event; they feed
        ' ShowDescription's last-position check.
        SetDelayedHint(e.X, e.Y, sHintchkAutoText)
    End Sub

    Private Sub chkSpace_MouseMove( _
    ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkSpace.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkSpace)
    End Sub

    Private Sub chkEnter_MouseMove(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnter.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkEnter)
    End Sub
    Private Sub cmbSpace_MouseMove(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbSpace.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmbSpace)
    End Sub

    Private Sub cmbEnter_MouseMove(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbEnter.MouseMove

        SetDelayedHint(e.X, e.Y, sHintcmbEnter)
    End Sub
    Private Sub chkKeys_MouseMove(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkKeys.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkKeys)
    End Sub

    Private Sub chkEnableInComments_MouseMove(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableInComments.MouseMove

        SetDelayedHint(e.X, e.Y, sHintchkEnableInComments)

    End Sub
    ''' <summary>
    ''' An empty hint makes the timer's Elapsed handler send the general prompt instead of a setting
    ''' description.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' The timer restarts only when the hint text changes,
        ' so small moves within one control keep the pending hint instead of delaying it again.
        If (ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint)) AndAlso Not String.Equals(sHint, sDelayedHint) Then
            ' Or, not OrElse, is used above, so ShowDescription runs on every call and LastX/LastY
            ' always follow the latest position. At load, sDelayedHint starts as Nothing and the
            ' hint is empty, so String.Equals returns False, the timer starts and the general
            ' prompt appears 500 ms later.
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                ' 500 ms pause before a hover hint appears; because each new hint restarts the
                ' count, only the control the mouse settles on gets its hint shown.
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start resets the countdown, so the hint waits a full 500 ms after the
            ' latest change of text.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The pane is the SynchronizingObject, so Elapsed runs on the UI thread and ShowHint
    ''' subscribers receive this call there.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) _
    Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' System.Timers.Timer repeats by default, so stopping here makes each restart deliver the
        ' hint once rather than every 500 ms.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            ' An empty pending hint, as set by ClearDescription, falls back to this general
            ' prompt.
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub
    ''' <summary>
    ''' Last coordinates seen by ShowDescription. They start at 0 and are shared by the MouseMove
    ''' events of all controls.
    ''' </summary>
    Dim LastX As Integer
    Dim LastY As Integer

    Private Function ShowDescription( _
    Optional ByVal X As Integer = -1, _
    Optional ByVal Y As Integer = -1 _
    ) As Boolean
        'to avoid the annoying hint when mouse pointer passes through the hint - 
        'used by MouseMove event
        If X = -1 And Y = -1 Then
            ' -1, -1 means no position, as passed from Me_Load; it always counts as showable and
            ' leaves LastX/LastY untouched.
            ShowDescription = True
        Else
            ' For example, a move reported at (12, 4) followed by another at (12, 4) returns False
            ' the second time, while (13, 4) would return True and be stored.
            If (LastX = X) And (LastY = Y) Then
                ShowDescription = False
            Else
                LastX = X
                LastY = Y
                ShowDescription = True
            End If
        End If
    End Function

    Private Sub Me_MouseMove( _
    ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ' Moving over the pane's own surface, outside any child control, sets an empty hint so the
        ' general prompt returns after the delay.
        ClearDescription(e.X, e.Y)

    End Sub

    Private Sub Me_Load( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles MyBase.Load

        On Error Resume Next
        ' Hint texts are filled before the initial empty hint is scheduled.
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    Private Sub RadioButton1_Enter(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles RadioButton1.Enter

        RaiseEvent ShowHint(sHintRB1)
    End Sub

    Private Sub RadioButton1_MouseMove(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs) Handles RadioButton1.MouseMove
        SetDelayedHint(e.X, e.Y, sHintRB1)
    End Sub

    Private Sub RadioButton2_Enter( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles RadioButton2.Enter

        RaiseEvent ShowHint(sHintRB2)
    End Sub

    Private Sub RadioButton2_MouseMove(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs) Handles RadioButton2.MouseMove
        SetDelayedHint(e.X, e.Y, sHintRB2)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The timer is stopped before it is disposed, so no Elapsed is marshalled to this pane
        ' after it is gone.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
End Class
