''' <summary>
''' Options pane for the property-tip timing settings (a show delay in milliseconds, an auto-close
''' time in seconds and a mouse-movement threshold in pixels), each held in a text box. InitOptions
''' fills the boxes from the per-user settings store, and SaveOptions writes back only the values
''' that are in range. The focus-loss and validation handlers reset bad entries to the defaults 250,
''' 5 and 10. Help text reaches the host through ShowHint: at once when a box gets focus, or after a
''' 500 ms timer driven by mouse movement, with the hover helpers sharing sDelayedHint and the last
''' mouse position.
''' </summary>
Friend Class ctlPane_Tips_Delay
#Region "Variables & events"
    Public Event ShowHint(ByVal HintMsg As String)

    Private Const S_REG_KEY As String = "PropertyTips"

#End Region

#Region "Public methods"
    Sub InitOptions()
        ' The third argument is the default used when no value is stored, and the reset handlers
        ' below fall back to the same numbers.
        Me.txtDelay.Text = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Delay", 250)
        Me.txtAutoClose.Text = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CloseInterval", 5)
        Me.txtPixels.Text = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Neighbourhood", 10)
    End Sub

    Sub SaveOptions()
        Dim oAppSettings As DraraRen.CAppSettings

        oAppSettings = g_oAppSettings_HKCU
        ' A value outside its range is not written, so the stored one stays; for example, a Delay
        ' of "50" fails the 100 check and the previous setting survives.
        If IsNumeric(txtDelay.Text) AndAlso (Val(txtDelay.Text) >= 100 And Val(txtDelay.Text) <= 2000) Then
            oAppSettings.SaveSetting(S_REG_KEY, "Delay", txtDelay.Text)
        End If
        If IsNumeric(txtAutoClose.Text) AndAlso (Val(txtAutoClose.Text) >= 0 And Val(txtAutoClose.Text) <= 60) Then
            oAppSettings.SaveSetting(S_REG_KEY, "CloseInterval", txtAutoClose.Text)
        End If
        If IsNumeric(txtPixels.Text) AndAlso (Val(txtPixels.Text) >= 0 And Val(txtPixels.Text) <= 20) Then
            oAppSettings.SaveSetting(S_REG_KEY, "Neighbourhood", txtPixels.Text)
        End If

        oAppSettings = Nothing
    End Sub
#End Region

#Region "Events"
    Private Sub txtAutoClose_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAutoClose.LostFocus
        ' Starting at -1 means text that is not numeric falls through to the range check and is
        ' reset to 5.
        Dim iValue As Integer = -1

        Try
            If IsNumeric(txtAutoClose.Text) Then
                ' CInt rounds "3.6" to 4 and throws on values too large for Integer, which the
                ' Catch turns into the default.
                iValue = CInt(txtAutoClose.Text)
            End If
        Catch
            txtAutoClose.Text = "5"
            Return
        End Try

        If iValue < 0 Or iValue > 60 Then
            txtAutoClose.Text = "5"
        End If
    End Sub

    Private Sub txtPixels_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPixels.Enter
        ' Focus shows the hint at once, bypassing the timer, and selecting all the text lets
        ' typing replace the value outright.
        RaiseEvent ShowHint(sHinttxtPixels)
        txtPixels.SelectionStart = 0
        txtPixels.SelectionLength = txtPixels.Text.Length
    End Sub

    Private Sub txtPixels_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPixels.LostFocus
        Dim iValue As Integer = -1

        Try
            If IsNumeric(txtPixels.Text) Then iValue = CInt(txtPixels.Text)
        Catch
            txtPixels.Text = "10"
            Return
        End Try

        If iValue < 0 Or iValue > 20 Then
            txtPixels.Text = "10"
        End If
    End Sub

    Private Sub txtDelay_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelay.Enter
        RaiseEvent ShowHint(sHinttxtDelay)
        txtDelay.SelectionStart = 0
        txtDelay.SelectionLength = txtDelay.Text.Length
    End Sub

    Private Sub txtDelay_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelay.LostFocus
        ' This stays 0 for text that is not numeric, which is below 100, so such text is reset to
        ' 250.
        Dim iValue As Integer

        Try
            If IsNumeric(txtDelay.Text) Then iValue = CInt(txtDelay.Text)
        Catch
            txtDelay.Text = "250"
            Return
        End Try

        If iValue < 100 Or iValue > 2000 Then
            txtDelay.Text = "250"
        End If
    End Sub

    Private Sub txtDelay_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDelay.Validated
        ' Validated repeats the LostFocus check, so the field is corrected whichever of the two
        ' events runs.
        Dim iValue As Integer

        Try
            If IsNumeric(txtDelay.Text) Then
                iValue = CInt(txtDelay.Text)
            End If
        Catch
            txtDelay.Text = "250"
            Return
        End Try

        If iValue < 100 Or iValue > 2000 Then
            txtDelay.Text = "250"
        End If
    End Sub

#End Region
#Region "Descriptions & tips"
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String

    ' Description Variables
    Private sHinttxtDelay As String
    Private sHinttxtAutoClose As String
    Private sHinttxtPixels As String

    Private Sub SetHintVariables()
        sHinttxtDelay = "Set the time interval before the Property Tips window is displayed. The value is expressed in milliseconds and must be in the range 100-2000. The default value is 250 ms."
        sHinttxtAutoClose = "Set the time interval before the Property Tips window is hidden. The value is expressed in seconds and must be in the range 0-60. The default value is 5 s."
        sHinttxtPixels = "The property tip will not change/show if the mouse is moved with less than this number of pixels. The value is expressed in pixels and must be in the range 0-20. The default value is 10 pixels."
    End Sub

    Private Sub txtDelay_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtDelay.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtDelay)
    End Sub


    Private Sub txtAutoClose_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtAutoClose.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtAutoClose)
    End Sub

    Private Sub txtPixels_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPixels.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtPixels)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' Passing no hint selects the empty string, the case that later shows the generic prompt.
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Or does not short-circuit, so ShowDescription always runs and records the position even
        ' when the hint is unchanged. Only a change of hint text restarts the timer: moving within
        ' txtDelay keeps the countdown running, while moving from txtDelay onto the pane sets ""
        ' and restarts it.
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            If Not String.Equals(sHint, sDelayedHint) Then
                sDelayedHint = sHint
                ' The timer is created on first use, and SynchronizingObject ties its Elapsed
                ' event to this control.
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    oTmrDelayedHint.SynchronizingObject = Me
                End If
                ' Stop followed by Start restarts the 500 ms countdown, so the hint appears half a
                ' second after the last change of target.
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' With the pane as SynchronizingObject, System.Timers.Timer raises Elapsed on the UI thread,
    ''' so ShowHint from here arrives there. Handlers that touch controls need not marshal.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping here makes the timer fire once per restart, since a Timers.Timer repeats by
        ' default.
        oTmrDelayedHint.Stop()

        ' An empty hint, set when the mouse is over the pane background, gives the generic prompt
        ' instead.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Dim m_iLastX As Integer
    Dim m_iLastY As Integer
    ''' <summary>
    ''' The pair -1,-1 means no position and returns True without being stored. Otherwise the result
    ''' is True only when the point differs from the last one seen. Coordinates are relative to
    ''' whichever control raised MouseMove, so the same X and Y in two different controls count as
    ''' unchanged.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        If X = -1 And Y = -1 Then
            Return True

        ElseIf m_iLastX = X And m_iLastY = Y Then
            Return False
        Else
            m_iLastX = X
            m_iLastY = Y
            Return True
        End If

    End Function


#Region "Events - Delayed hint"

    Private Sub ctlPane_Tips_Delay_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles MyBase.Layout
        ' Each text box is placed right after its caption and each unit label right after its box,
        ' so a longer caption pushes its field and unit along.
        txtDelay.Left = lblPropertyTips.Left + lblPropertyTips.Width
        lblLabel1.Left = txtDelay.Left + txtDelay.Width

        txtAutoClose.Left = lblAutocloseIn.Left + lblAutocloseIn.Width
        lblSeconds.Left = txtAutoClose.Left + txtAutoClose.Width

        txtPixels.Left = lblMouseMovement.Left + lblMouseMovement.Width
        lblPixels.Left = txtPixels.Left + txtPixels.Width
    End Sub

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Moving over the pane itself clears the hint, which after the delay yields the generic
        ' prompt.
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ' sDelayedHint is still Nothing here, and String.Equals tells Nothing from "", so this
        ' call starts the timer and the generic prompt shows.
        ClearDescription(-1, -1)
    End Sub
#End Region

#End Region

    Private Sub txtAutoClose_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAutoClose.Enter
        ' As with the other boxes, focus shows this hint immediately and selects the text for
        ' replacement.
        RaiseEvent ShowHint(sHinttxtAutoClose)
        txtAutoClose.SelectionStart = 0
        txtAutoClose.SelectionLength = txtAutoClose.Text.Length
    End Sub

    Private Sub txtAutoClose_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAutoClose.Validated
        Dim iValue As Integer

        Try
            If IsNumeric(txtAutoClose.Text) Then
                iValue = CInt(txtAutoClose.Text)
            End If
        Catch
            txtAutoClose.Text = "5"
            Return
        End Try

        If iValue < 0 Or iValue > 60 Then
            txtAutoClose.Text = "5"
        End If
    End Sub

    Private Sub txtPixels_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPixels.Validated
        Dim iValue As Integer

        Try
            If IsNumeric(txtPixels.Text) Then iValue = CInt(txtPixels.Text)
        Catch
            txtPixels.Text = "10"
            Return
        End Try

        If iValue < 0 Or iValue > 20 Then
            txtPixels.Text = "10"
        End If
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The check covers a timer that was never created, and clearing the field means a later
        ' SetDelayedHint would build a fresh one.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
End Class
