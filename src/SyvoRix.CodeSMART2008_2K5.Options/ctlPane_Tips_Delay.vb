Imports SyvoRix.CodeSMART2008_2K5.WebUpdate
''' <summary>
''' Options pane for the Property Tips delay, autoclose and mouse sensitivity values stored under
''' the PropertyTips key.
''' </summary>
Friend Class ctlPane_Tips_Delay

#Region "   Members"

    Private Const S_REG_KEY As String = "PropertyTips"

    ''' <summary>
    ''' Created on first use in SetDelayedHint. It is Nothing until the mouse first moves with new
    ''' hint text.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer

    Private sDelayedHint As String
    Private sHinttxtDelay As String               'Hint for the txtDelay textbox
    Private sHinttxtAutoClose As String           'Hint for the txtAutoClose textbox
    Private sHinttxtPixels As String              'Hint for the txtPixels textbox

#End Region


#Region "   Events"
    
    ''' <summary>
    ''' Raised on Enter and on timer expiry, both on the UI thread.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

#End Region

#Region "   Methods"

    Public Sub InitOptions()
        
        'Get the delay preference
        txtDelay.Text = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Delay", 250)
        ' The defaults 250, 5 and 10 are repeated in the designer, the LostFocus/Validated
        ' handlers and the hint texts. Keep them all equal.
        txtAutoClose.Text = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CloseInterval", 5)
        txtPixels.Text = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Neighbourhood", 10)
        
    End Sub

    Public Sub SaveOptions()

        'If ok than save delay
        With g_oAppSettings_HKCU

            ' Values outside the range are not saved, and the previously stored value remains. Val
            ' reads "150.5" as 150.5, so a decimal still in range is saved as text.
            If IsNumeric(txtDelay.Text) AndAlso _
                (Val(txtDelay.Text) >= 100 And Val(txtDelay.Text) <= 2000) Then

                .SaveSetting(S_REG_KEY, "Delay", txtDelay.Text)

            End If

            If IsNumeric(txtAutoClose.Text) AndAlso _
                (Val(txtAutoClose.Text) >= 0 And Val(txtAutoClose.Text) <= 60) Then

                .SaveSetting(S_REG_KEY, "CloseInterval", txtAutoClose.Text)

            End If

            If IsNumeric(txtPixels.Text) AndAlso _
                (Val(txtPixels.Text) >= 0 And Val(txtPixels.Text) <= 20) Then

                .SaveSetting(S_REG_KEY, "Neighbourhood", txtPixels.Text)

            End If
        End With
    End Sub

#End Region

#Region "   Event Handlers"

    Private Sub txtAutoClose_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAutoClose.LostFocus

        With txtAutoClose

            Dim tmp As Integer = -1
            Try
                ' As with txtPixels, non-numeric text leaves tmp at -1, which is out of range, so
                ' the text is reset to the default.
                If IsNumeric(.Text) Then tmp = CInt(.Text)
            Catch
                .Text = "5"
            Exit Sub
            End Try

            If tmp < 0 Or tmp > 60 Then
                .Text = "5"
            End If
        End With
    End Sub


    'Prompt user with required info about the textbox control
    Private Sub txtPixels_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPixels.Enter

        RaiseEvent ShowHint(sHinttxtPixels)
        
        'Select all of the text in the control
        txtPixels.SelectionStart = 0
        txtPixels.SelectionLength = txtPixels.Text.Length

    End Sub

    Private Sub txtPixels_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPixels.LostFocus

        With txtPixels

            Dim tmp As Integer = -1
            Try
                ' Non-numeric text leaves tmp at -1, which is outside 0-20, so the text is reset
                ' to the default.
                If IsNumeric(.Text) Then tmp = CInt(.Text)
            Catch
                .Text = "10"
            Exit Sub
            End Try

            If tmp < 0 Or tmp > 20 Then
                .Text = "10"
            End If
        End With
    End Sub

    Private Sub txtDelay_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelay.Enter

        RaiseEvent ShowHint(sHinttxtDelay)

        'Select all of the text in the control
        txtDelay.SelectionStart = 0
        txtDelay.SelectionLength = txtDelay.Text.Length

    End Sub

    Private Sub txtDelay_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelay.LostFocus

        With txtDelay

            Dim tmp As Integer
            Try
                ' Non-numeric text gives tmp = 0, which is below 100, so it is reset to 250.
                ' Out-of-Integer values such as "9999999999" make CInt throw and take the Catch
                ' path. Decimals are rounded only for the check: "150.5" gives 150 and is kept as
                ' typed.
                If IsNumeric(.Text) Then tmp = CInt(.Text)
            Catch
                .Text = "250"
            Exit Sub
            End Try

            If tmp < 100 Or tmp > 2000 Then
                .Text = "250"
            End If
        End With
    End Sub

    ''' <summary>
    ''' This runs the same check as txtDelay_LostFocus, so any change to the range or default must
    ''' be made in both.
    ''' </summary>
    Private Sub txtDelay_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelay.Validated

        With txtDelay

            Dim tmp As Integer
            Try
                If IsNumeric(.Text) Then tmp = CInt(.Text)
            Catch
                .Text = "250"
            Exit Sub
            End Try

            If tmp < 100 Or tmp > 2000 Then
                .Text = "250"
            End If
        End With
    End Sub


#End Region

#Region "   Methods"

    Private Sub SetHintVariables()

        'Set the hint for the txtDelay textbox
        sHinttxtDelay = _
                    "Set the time interval before the Property Tips window is displayed. " & _
                    "The value is expressed in milliseconds and must be in the range 100-2000. " & _
                    "The default value is 250 ms."

        'Set the hint for the txtAutoClose textbox
        sHinttxtAutoClose = _
                    "Set the time interval before the Property Tips window is hidden. " & _
                    "The value is expressed in seconds and must be in the range 0-60. " & _
                    "The default value is 5 s."

        'Set the hint for the txtPixels textbox
        sHinttxtPixels = _
                    "The property tip will not change/show if the mouse is moved with less than this number of pixels. " & _
                    "The value is expressed in pixels and must be in the range 0-20. " & _
                    "The default value is 10 pixels."

    End Sub


    'Show a delayed hint when the mouse is moved over the delay text box
    Private Sub txtDelay_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtDelay.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHinttxtDelay)
    End Sub
    
    'Show a delayed hint when the mouse is moved over the AutoClose text box
    Private Sub txtAutoClose_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtAutoClose.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHinttxtAutoClose)
    End Sub

    'Show a delayed hint when the mouse is moved over the Pixels text box
    Private Sub txtPixels_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPixels.MouseMove
        Me.SetDelayedHint(e.X, e.Y, sHinttxtPixels)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        'Clear the description when the user is not pointing at 1 of
        'the textboxes
        Me.SetDelayedHint(X, Y, "")
    End Sub
    
    ''' <summary>
    ''' A hint starts only when the mouse has moved and the text differs from the pending one, so
    ''' repeated moves over one box do not keep restarting the countdown.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        'Only start a delayed hint if the mouse has moved or the hint changed
        If Me.ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub

        'Only start a timer to show a hint if the text is new
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then

            'Set the new sDelayedHint and start the timer
            'Note: instantiate the timer if required
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer
                ' This is a fixed 500 ms and is set only when the timer is first created. It is
                ' not the Delay value edited on this page.
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            ' Stop then Start restarts the full 500 ms wait, so only the last hint chosen within
            ' that time is shown.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()

        End If
    End Sub


    ''' <summary>
    ''' SynchronizingObject is the pane, so this runs on the UI thread. ShowHint handlers
    ''' are called there too, and any error is swallowed.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        'If an error occurs, ignore it
        On Error Resume Next

        'Stop the timer
        Me.oTmrDelayedHint.Stop()

        'If we have a hint to return, then get it, otherwise
        'return the default hint
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            ' An empty pending hint means the mouse is over the pane background, so the general
            ' prompt is shown.
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' Static lX/lY are shared by every caller, and each MouseMove passes coordinates relative to
    ''' its own control. The same X,Y seen on two different controls therefore counts as "not
    ''' moved". Passing -1,-1 always returns True and leaves the stored position unchanged.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        'Return True if the popup can be shown.  When the mouse moves over
        'the popup form, it briefly receives the MouseMove event as it
        'vanishes, creating an infinite loop that you can manage to
        'make look really strange, so check to see if the mouse has
        'moved, and ignore the event if it hasn't
        Static lX As Integer
        Static lY As Integer

        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf lX = X And lY = Y Then
            'The mouse hasn't moved, so ignore the MouseMove event
            ShowDescription = False
        Else
            'The mouse has moved so save the current values and return True
            lX = X
            lY = Y
            ShowDescription = True
        End If

    End Function

    ''' <summary>
    ''' The labels are AutoSize, so each box and unit label is placed from the measured label width.
    ''' This overrides the designer's Left values whenever the text or font changes the width.
    ''' </summary>
    Private Sub ctlPane_Tips_Delay_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout

        'txtDelay follows on from the right of lblPropertyTips
        txtDelay.Left = lblPropertyTips.Left + lblPropertyTips.Width

        'lblLabel1 follows on from the right of txtDelay
        lblLabel1.Left = txtDelay.Left + txtDelay.Width

        'txtAutoClose follows on from the right of lblAutocloseIn
        txtAutoClose.Left = lblAutocloseIn.Left + lblAutocloseIn.Width

        'lblSeconds follows on from the right of txtAutoClose
        lblSeconds.Left = txtAutoClose.Left + txtAutoClose.Width

        'txtPixels follows on from the right of lblMouseMovement
        txtPixels.Left = lblMouseMovement.Left + lblMouseMovement.Width

        'lblPixels follows on from the right of txtPixels
        lblPixels.Left = txtPixels.Left + txtPixels.Width

    End Sub

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        'When the mouse moves over the control, clear the full description
        ClearDescription(e.X, e.Y)

    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'If an error occurs, ignore it
        On Error Resume Next

        'Set variables
        SetHintVariables()

        'Clear the description
        ClearDescription(-1, -1)

    End Sub

    Private Sub txtAutoClose_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAutoClose.Enter

        RaiseEvent ShowHint(sHinttxtAutoClose)

        'Select all of the text in the control
        txtAutoClose.SelectionStart = 0
        txtAutoClose.SelectionLength = txtAutoClose.Text.Length

    End Sub

    Private Sub txtAutoClose_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAutoClose.Validated

        With txtAutoClose

            Dim tmp As Integer
            Try
                If IsNumeric(.Text) Then tmp = CInt(.Text)
            Catch
                .Text = "5"
            Exit Sub
            End Try

            If tmp < 0 Or tmp > 60 Then
                .Text = "5"
            End If
        End With
    End Sub


    Private Sub txtPixels_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPixels.Validated

        With txtPixels

            Dim tmp As Integer
            Try
                If IsNumeric(.Text) Then tmp = CInt(.Text)
            Catch
                .Text = "10"
            Exit Sub
            End Try

            If tmp < 0 Or tmp > 20 Then
                .Text = "10"
            End If
        End With
    End Sub

#End Region


End Class
