''' <summary>
''' Lets the user choose where dialogs open: either at their last saved position or centered on the
''' current display. When centering, the user also picks whether the current display is the one
''' under the mouse or the one holding the IDE. InitOptions loads both choices under the "Settings"
''' key, taking the centering default from the monitor count, and SaveOptions writes them back as 1
''' or 0. Focusing a choice raises ShowHint at once, while hovering schedules the hint through a 500
''' ms timer so it shows only after the pointer settles. Load must fill the hint strings before any
''' hint is raised.
''' </summary>
Friend Class ctlPane_Interface_DialogPos
    Private Const S_REG_KEY = "Settings"

    Private sDelayedHint As String
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sHintradAlwaysSave As String
    Private sHintradAlwaysCenter As String
    Private sHintradMouse As String
    Private sHintradNETide As String
    ''' <summary>
    ''' Pointer position from the last hover report; ShowDescription compares against it to ignore
    ''' repeat reports at the same spot.
    ''' </summary>
    Private iLastX, iLastY As Integer


    Public Sub InitOptions()
        Dim oAppSettings As SolvaRen.CAppSettings
        Dim oSysMetrics As SolvaRen.CSysMetrics
        Dim sSubKey As String
        Dim sKey As String
        Dim vDefaultValue As Object
        Dim iMetrics As Integer

        oAppSettings = GlobalTypes.g_oAppSettings_HKCU
        oSysMetrics = New SolvaRen.CSysMetrics

        ' is more than one monitor attached to the display?
        iMetrics = 1
        Try
            ' If the monitor count can't be read, iMetrics stays 1, so the single-monitor default
            ' is used.
            iMetrics = oSysMetrics.GetMetric(SolvaRen.ESysMetric.SM_CMONITORS)
        Catch


        End Try

        ' set default value:
        If iMetrics > 1 Then
            ' perfect for dual monitor setups -- center dialog on same monitor as IDE
            vDefaultValue = 1
        Else
            ' the settings are normally saved, but newly opened dialogs always position over the code window
            vDefaultValue = 0
        End If

        sSubKey = S_REG_KEY
        ' The stored value is converted to Boolean, so a stored 1 checks the centering choice and
        ' 0 leaves it clear; with nothing stored, two or more monitors give 1 and one monitor
        ' gives 0. The other choice is set to the opposite, so exactly one of the pair is checked.
        sKey = "AlwaysCenter" : radAlwaysCenter.Checked = oAppSettings.GetSetting(sSubKey, sKey, vDefaultValue)
        radAlwaysSave.Checked = Not radAlwaysCenter.Checked

        ' With nothing stored this defaults to 0, which leaves radNETide checked whatever the
        ' monitor count.
        sSubKey = "ContainingMouseCursor" : radMouse.Checked = oAppSettings.GetSetting(S_REG_KEY, sSubKey, 0)
        radNETide.Checked = Not radMouse.Checked

        ' The display sub-choice only matters when centering, so it is disabled when saved
        ' positions are used.
        If radAlwaysSave.Checked = True Then
            pnlPanel2.Enabled = False
            lblConsider.Enabled = False
            radMouse.Enabled = False
            radNETide.Enabled = False
        End If

        oAppSettings = Nothing

    End Sub

    Public Sub SaveOptions()
        Dim oAppSettings As SolvaRen.CAppSettings
        Dim sSubKey As String
        Dim sKey As String
        Dim vValue As Object

        oAppSettings = GlobalTypes.g_oAppSettings_HKCU

        sKey = S_REG_KEY
        ' Writes 1 or 0 under the same key and value names InitOptions reads, so a saved choice
        ' comes back on the next load.
        sSubKey = "AlwaysCenter" : vValue = IIf(radAlwaysCenter.Checked = True, 1, 0) : oAppSettings.SaveSetting(sKey, sSubKey, vValue)
        sSubKey = "ContainingMouseCursor" : vValue = IIf(radMouse.Checked = True, 1, 0) : oAppSettings.SaveSetting(S_REG_KEY, sSubKey, vValue)


        oAppSettings = Nothing
    End Sub

    Private Sub radAlwaysSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAlwaysSave.Click
        If radAlwaysSave.Checked = True Then
            pnlPanel2.Enabled = False
            lblConsider.Enabled = False
            radMouse.Enabled = False
            radNETide.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Re-enables the display sub-choice that radAlwaysSave_Click and InitOptions disable.
    ''' </summary>
    Private Sub radAlwaysCenter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAlwaysCenter.Click
        If radAlwaysCenter.Checked = True Then
            pnlPanel2.Enabled = True
            lblConsider.Enabled = True
            radMouse.Enabled = True
            radNETide.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Keyboard focus shows the hint immediately, bypassing the hover delay.
    ''' </summary>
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

    ''' <summary>
    ''' Setting Checked in code does not raise the Click event, so the handler is called directly to
    ''' update the enabled state.
    ''' </summary>
    Private Sub lblSimpleMOn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSimpleMOn.Click
        On Error Resume Next
        radAlwaysSave.Checked = True
        radAlwaysSave_Click(sender, e)
    End Sub

    Private Sub lblRecMultiMon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblRecMultiMon.Click
        On Error Resume Next
        radAlwaysCenter.Checked = True
        radAlwaysCenter_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Called from Me_Load; until then the hint fields are Nothing.
    ''' </summary>
    Private Sub SetHintVariables()

        sHintradAlwaysSave = "Perfect for single monitor systems, this setting instructs CodeSMART to always open windows at the last position they were closed at."
        sHintradAlwaysCenter = "On multiple monitor systems, check this to make sure CodeSMART windows are always opened centered on the current display."
        sHintradMouse = "The current display will always be considered the one that contains the mouse cursor."
        sHintradNETide = "The current display will always be considered the one that contains the active VS.NET session."

    End Sub

    ''' <summary>
    ''' Coordinates are relative to the control under the pointer.
    ''' </summary>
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


#Region "IntelliSense-Driven Delayed Hints"

    Public Event ShowHint(ByVal HintMsg As String)

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        Dim blnShowDelayedHint As Boolean

        ' A repeat report at the same coordinates with the same hint exits here and neither changes
        ' the hint nor restarts the timer.
        blnShowDelayedHint = ShowDescription(X, Y)
        ' Example: two moves to the same X,Y over radMouse both pass sHintradMouse; the second
        ' gets False here and exits.
        If blnShowDelayedHint = False AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If

        ' VB compares Nothing as equal to an empty string, so the first call from Me_Load, passing
        ' "" while sDelayedHint is still Nothing, needs the Is Nothing test to start the timer. A
        ' move to new coordinates with an unchanged hint passes neither test and leaves the
        ' running countdown alone.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            ' TO HANDLE AN ACTUAL CHANGE IN THE HINT...
            ' keep the hint...
            sDelayedHint = sHint
            ' Create timer if it is not initialized.
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' Makes Elapsed run on this control's UI thread, so handlers of ShowHint run where
                ' they can update controls.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Restart timer so the hint shows after the delay.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        ' The timer repeats by default, so it is stopped to raise each scheduled hint once.
        oTmrDelayedHint.Stop()
        ' An empty hint, set at load or when the pointer is over the pane's background, shows the
        ' general prompt instead.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Dim blnR As Boolean

        ' -1,-1 forces a show and leaves the recorded position unchanged.
        If X = -1 And Y = -1 Then
            ' treat caller as if it forced a show...
            blnR = True
        ElseIf X = iLastX And Y = iLastY Then
            ' exact same spot...
            blnR = False
        Else
            ' Recording the new spot makes the next report at these coordinates count as a repeat.
            iLastX = X
            iLastY = Y
            blnR = True
        End If

        Return blnR
    End Function
#End Region

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Moving over the pane itself, outside any option, passes an empty hint, which after the
        ' delay restores the general prompt.
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            ' Setting the WithEvents field to Nothing also detaches the Elapsed handler.
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ' Schedules the general prompt to appear 500 ms after the pane loads.
        ClearDescription(-1, -1)
    End Sub
End Class
