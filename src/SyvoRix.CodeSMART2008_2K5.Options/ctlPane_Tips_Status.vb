' Options pane with a single checkbox that turns Property Tips on or off, stored as the "Enabled"
' value under the same "PropertyTips" HKCU settings used by the property-list pane. InitOptions
' loads the box and SaveOptions writes it back. Mouse moves and focus raise ShowHint through a 500
' ms delayed-hint scheme: SetDelayedHint restarts a timer only when the hint text changes, and the
' timer's Elapsed handler raises the held text or a general message.
Imports System.Timers

Friend Class ctlPane_Tips_Status

    ''' <summary>
    ''' Raised in order to display hint messages
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

    Private Const S_REG_KEY As String = "PropertyTips"

    ''' <summary>
    ''' Populates the screen controls with registry-saved values
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitOptions()

        ' Defaults to 1 when no value is stored, and any nonzero number counts as enabled.
        Me.chkOpEnablePropTips.Checked = CInt(GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Enabled", 1)) <> 0

    End Sub

    ''' <summary>
    ''' Saves the options displayed on this page
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveOptions()
        ' Stored as 1 or 0, matching the numeric test in InitOptions.
        GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Enabled", IIf(Me.chkOpEnablePropTips.Checked, 1, 0))
    End Sub

    Private Sub chkOpEnablePropTips_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOpEnablePropTips.Enter
        RaiseEvent ShowHint(sHintchkOpEnablePropTips)
    End Sub

    #Region "Description Mgmt"

    ''' <summary>
    ''' Elapsed comes on the UI thread because the SynchronizingObject is the pane.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer
    Private sDelayedHint As String

    Private sHintchkOpEnablePropTips As String

    Private Sub SetHintVariables()
        sHintchkOpEnablePropTips = "Check this option if you want CodeSMART to display Property Tips in the active designer window."
    End Sub

    Private Sub chkOpEnablePropTips_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkOpEnablePropTips.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkOpEnablePropTips)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' Repeat moves at the same coordinates with the same hint do nothing.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Return

        ' Is Nothing is tested separately because VB compares Nothing and "" as equal strings;
        ' without it the empty hint sent from Me_Load would never start the timer.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            oTmrDelayedHint.Stop()  'avoid previous event being raised
            oTmrDelayedHint.Start() 'start a fresh countdown
        End If

    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stops the repeating timer so each countdown shows one hint.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        Static iLastX As Integer
        Static iLastY As Integer

        ' (-1,-1) always passes without being stored as the last position.
        If X = -1 And Y = -1 Then
            Return True
        ElseIf iLastX = X And iLastY = Y Then
            'don't show description
            Return False
        Else
            iLastX = X
            iLastY = Y
            Return True
        End If

    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    #End Region

End Class
