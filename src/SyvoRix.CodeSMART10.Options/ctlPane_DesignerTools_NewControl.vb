Friend Class ctlPane_DesignerTools_NewControl

    'Event to push description for options into the main form
    Public Event ShowHint(ByVal HintMsg As String)

    'Name of registry key in HK_CURRENT_USER
    Const S_REG_KEY As String = "Designer Tools\NewControlSpy"

    'Timer to synchronize the reduction of the setting description and
    'only execute code every .5 seconds to determine whether we need to
    'reduce
    WithEvents oTmrDelayedHint As System.Timers.Timer

    'Contains the delayed hint text
    Dim sDelayedHint As String

    ' All variables to hold hints for options
    Dim sHintchkEnable As String

    'When this Form is used on the Options UI, it is called to load
    'the saved setting into the control
    Public Sub InitOptions()
        ' A missing value defaults to 1, so the feature starts enabled. Any nonzero stored number
        ' converts to Checked = True.
        chkEnable.Checked = CInt(GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Enable", 1))

    End Sub

    'When this Form is used on the Options UI, it is automatically called
    'when the OK button is pressed to save changes
    Public Sub SaveOptions()
        ' Stored as 1 or 0 rather than as a Boolean, so InitOptions can read it back through CInt.
        GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Enable", IIf(chkEnable.Checked, 1, 0))
    End Sub

    ''''''''''''
    ' Options' mouse hover section to group all mouse overs
    ''''''''''''
#Region "Mouse Overs"

    ''' <summary>
    ''' Keyboard focus shows the hint at once, without the delay.
    ''' </summary>
    Private Sub chkEnable_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnable.Enter
        RaiseEvent ShowHint(sHintchkEnable)
    End Sub

    ''' <summary>
    ''' This method initializes the string values displayed to the user when hovering
    ''' the mouse over any of the options' controls
    ''' </summary>
    Private Sub SetHintVariables()
        ' This must stay non-empty, since an empty hint means the default prompt.
        sHintchkEnable = "Check this option if you want to be asked for the 'Name' and 'Text' properties whenever a new control is created."
    End Sub

    'Event to add hints when user hovers over options
    Private Sub chkEnable_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnable.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnable)
    End Sub

    ''' <summary>
    ''' This method remove any hints shown to the user and trigger the timer
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' This method triggers the event to show the user a hint in the Options' hints
    ''' section.
    ''' At the same time, it triggers the countdown timer to determine whether to
    ''' clear the option/setting description displayed. 
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="sHint"></param>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Only the text change restarts the 500 ms countdown. Moving within the same control keeps
        ' the pending hint and does not postpone it.
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            If Not String.Equals(sHint, sDelayedHint) Then
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New System.Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    oTmrDelayedHint.SynchronizingObject = Me
                End If
                ' Stop before Start restarts a running countdown, so the shown hint is the last
                ' one requested after the pointer stayed on it for 500 ms.
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    'Once this delayed hint timer expires, it'll update the Options' hin section
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        ' The pane is the SynchronizingObject, so Elapsed runs on the UI thread and ShowHint
        ' handlers are called there too.
        On Error Resume Next

        ' Stopping here makes the timer fire once per hint change.
        oTmrDelayedHint.Stop()
        ' sDelayedHint is always assigned before the timer is first started, so it is not Nothing
        ' here.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            ' An empty hint comes from the pane background, so the default prompt is shown.
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

    ''' <summary>
    ''' Checkbox and pane coordinates share these fields. Pointer (3,3) on the checkbox then (3,3)
    ''' on the pane counts as no movement.
    ''' </summary>
    Dim iXHintVar, iYHintVar As Integer

    ''' <summary>
    ''' Determines if we must show the description for an option (if any).
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <returns>
    ''' Returns true if we want to show a description. It'll return faulse
    ''' in cases where a mouse hover occurred but is not necessary to change
    ''' the description
    ''' </returns>
    ''' <remarks>
    ''' This method is particularly useful when the mouse hovers over a group
    ''' an control as a whole like the Code Module or a GroupBox. In those
    ''' cases a MouseMove event can fire multiple times when the user moves
    ''' the mouse just a little over 1 pixel. If the X and Y are the same as
    ''' the previous X and Y, we ignore it (similar to a Throttling method);
    ''' that way, the system won't be path.
    ''' </remarks>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        ' The value of -1 for the X and Y parameters means we must update the description
        ' regardless of when the action took place. This is also true when the user moves
        ' out of the options form; in that case, we also need to reset the description
        If X = -1 And Y = -1 Then
            ' The stored position is left unchanged here.
            Return True
        Else
            ' This verification is made to prevent to prevent multiple MouseMove
            ' events to improve performance. It basically ignores mouse moves unless
            ' the mouse actually moves from one X, Y to a different X, Y. In that case
            ' the description changes and we need to update it.
            If iXHintVar = X And iYHintVar = Y Then
                ' Same X, Y as the previous MouseMove event, no need to update description
                ' This saves time from code that would attempt to change the text but no value would be changed
                Return False
            Else
                ' If we get here, then it's a new X and Y so it's a new MouseMove event
                ' It's a different X, Y that has't had a previous event
                ' Store the current X and Y and update the description
                iXHintVar = X
                iYHintVar = Y
                Return True
            End If
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        'Hide tooltip descriptions
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' Hint texts must be set before any hint is requested.
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

#End Region
End Class
