' Loads and saves two dialog-positioning choices in the per-user settings store under the
' "Settings" key, and enables the display-choice radio pair only while centering is selected.
' InitOptions fills the radios from stored values, and SaveOptions writes each pair back as a
' single 1 or 0. Focusing a radio raises ShowHint at once. Hovering a radio goes through a 500 ms
' timer instead, and hovering the pane itself falls back to a default hint. Me_Load fills the hint
' strings and starts the first timer.
Partial Class ctlPane_Interface_DialogPos

    Public Event ShowHint(ByVal HintMsg As String)

    'Registry key for storing settings
    Const S_REG_KEY As String = "Settings"

    Public Sub InitOptions()
        'Read from the Registry
        With g_oAppSettings_HKCU
            'Default to Multiple Display mode if the current resolution supports it
            Dim oSysMetrics As New CyvaTor.CSysMetrics
            ' Starts at 1 so that if GetMetric throws, the default stays single-monitor and
            ' centering is off by default.
            Dim nSM_CMONITORS As Integer = 1
            Try
                'We expect this fail with a run-time exception if deprecated or unsupported by the
                'operating system (as always specified in the MSDN documentation for each metrics index)
                nSM_CMONITORS = oSysMetrics.GetMetric(CyvaTor.ESysMetric.SM_CMONITORS)
            Catch
            End Try
            Dim bDefault As Integer
            ' For example, two monitors give a count of 2, so bDefault is 1 and centering is
            ' checked when no value has been stored yet.
            If nSM_CMONITORS > 1 Then bDefault = 1 Else bDefault = 0
            radAlwaysCenter.Checked = CBool(.GetSetting(S_REG_KEY, "AlwaysCenter", bDefault))
            ' Each pair stores only one value, and the other radio is set to its complement.
            radAlwaysSave.Checked = Not radAlwaysCenter.Checked

            radMouse.Checked = CBool(.GetSetting(S_REG_KEY, "ContainingMouseCursor", 0))
            radNETide.Checked = Not radMouse.Checked

            'How to center
            If radAlwaysSave.Checked Then
                ' Only the disabled case is set here; otherwise the controls keep whatever Enabled
                ' state they already have.
                pnlPanel2.Enabled = False
                lblConsider.Enabled = False
                radMouse.Enabled = False
                radNETide.Enabled = False
            End If
        End With
    End Sub

    Public Sub SaveOptions()
        'Save to the Registry
        With g_oAppSettings_HKCU
            ' Stored as 1 or 0 so that the CBool reads in InitOptions turn it back into a Boolean.
            .SaveSetting(S_REG_KEY, "AlwaysCenter", IIf(radAlwaysCenter.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ContainingMouseCursor", IIf(radMouse.Checked, 1, 0))
        End With
    End Sub

    '*** Event handlers *********************************************************************************
    Private Sub radAlwaysSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAlwaysSave.Click
        ' Also called directly from lblSimpleMOn_Click, not only by a user click.
        If radAlwaysSave.Checked Then
            pnlPanel2.Enabled = False
            lblConsider.Enabled = False
            radMouse.Enabled = False
            radNETide.Enabled = False
        End If
    End Sub

    Private Sub radAlwaysCenter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAlwaysCenter.Click
        If radAlwaysCenter.Checked Then
            pnlPanel2.Enabled = True
            lblConsider.Enabled = True
            radMouse.Enabled = True
            radNETide.Enabled = True
        End If
    End Sub

    Private Sub radAlwaysSave_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAlwaysSave.Enter
        RaiseEvent ShowHint(sHintradAlwaysSave)
    End Sub

    Private Sub radAlwaysCenter_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAlwaysCenter.Enter
        RaiseEvent ShowHint(sHintradAlwaysCenter)
    End Sub

    Private Sub radMouse_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radMouse.Enter
        RaiseEvent ShowHint(sHintradMouse)
    End Sub

    Private Sub radNETide_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radNETide.Enter
        RaiseEvent ShowHint(sHintradNETide)
    End Sub

    Private Sub lblSimpleMOn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSimpleMOn.Click
        On Error Resume Next
        ' Setting Checked in code does not raise Click, so the handler is called explicitly to
        ' update the enabled state.
        radAlwaysSave.Checked = True
        radAlwaysSave_Click(sender, e)
    End Sub

    Private Sub lblRecMultiMon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblRecMultiMon.Click
        On Error Resume Next
        radAlwaysCenter.Checked = True
        radAlwaysCenter_Click(sender, e)
    End Sub


    '*** Smart hint support *****************************************************************************
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String
    Private sHintradAlwaysSave As String
    Private sHintradAlwaysCenter As String
    Private sHintradMouse As String
    Private sHintradNETide As String
    ''' <summary>
    ''' Must run before any hint is raised, because the hint fields are Nothing until it does;
    ''' Me_Load calls it first.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintradAlwaysSave = "Perfect for single monitor systems, this " & _
            "setting instructs CodeSMART to always open windows at the last position " & _
            "they were closed at."
        sHintradAlwaysCenter = "On multiple monitor systems, check this to make sure " & _
            "CodeSMART windows are always opened centered on the current display."
        sHintradMouse = "The current display will always be considered the one that " & _
            "contains the mouse cursor."
        sHintradNETide = "The current display will always be considered the one that " & _
            "contains the active Visual Studio session."
    End Sub

    Private Sub radAlwaysSave_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radAlwaysSave.MouseMove
        SetDelayedHint(e.X, e.Y, sHintradAlwaysSave)
    End Sub

    Private Sub radAlwaysCenter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radAlwaysCenter.MouseMove
        SetDelayedHint(e.X, e.Y, sHintradAlwaysCenter)
    End Sub

    Private Sub radMouse_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radMouse.MouseMove
        SetDelayedHint(e.X, e.Y, sHintradMouse)
    End Sub

    Private Sub radNETide_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radNETide.MouseMove
        SetDelayedHint(e.X, e.Y, sHintradNETide)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        'Clear the description
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        'Start a delayed hint timer to show the description text
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub
        ' Once a hint is set, moving within the same control does not restart the timer; only a
        ' change of hint text does.
        If sDelayedHint IsNot Nothing AndAlso sHint = sDelayedHint Then Exit Sub
        sDelayedHint = sHint
        If oTmrDelayedHint Is Nothing Then
            oTmrDelayedHint = New System.Timers.Timer
            oTmrDelayedHint.Interval = 500
            ' Makes Elapsed run on this control's thread, so handlers of ShowHint can touch the
            ' UI.
            oTmrDelayedHint.SynchronizingObject = Me
        End If
        ' Stopping and then starting restarts the full 500 ms wait. For example, moving from
        ' radMouse onto the pane sets an empty hint, and the default text appears half a second
        ' later.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        'Show the delayed hint or the default hint if hint is empty
        oTmrDelayedHint.Stop()
        ' The timer acts one-shot because the handler stops it. An empty hint, as set by
        ' ClearDescription, shows the default text.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Dim nMouse_X As Integer
    Dim nMouse_Y As Integer
    ''' <summary>
    ''' The pair -1,-1 is a sentinel that always reports movement without recording a position.
    ''' Otherwise the function compares against the last recorded position and replaces it when it
    ''' differs.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        'Returns true if the mouse moved
        If X = -1 And Y = -1 Then
            Return True
        ElseIf nMouse_X = X And nMouse_Y = Y Then
            Return False
        Else
            nMouse_X = X
            nMouse_Y = Y
            Return True
        End If

    End Function

    ''' <summary>
    ''' Passes an empty hint, so leaving a radio for the bare pane shows the default text after the
    ''' delay.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        'Clear the description
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ' At load sDelayedHint is still Nothing and the sentinel counts as movement, so neither
        ' early exit applies. The timer starts, and the default hint appears after 500 ms.
        ClearDescription(-1, -1)
    End Sub

End Class
