''' <summary>
''' Settings pane that sends hint text to its host through ShowHint and asks the host to open the
''' Code Analyzer options through ShowCAOptions. Keyboard entry and focus on the customize button
''' raise its hint at once. Mouse movement goes through SetDelayedHint instead, which waits 500 ms
''' with a timer before showing anything. Moving over the button queues the button's hint, and
''' moving over the pane background queues an empty hint, which Elapsed turns into the generic
''' prompt. Load fills the hint strings first and then queues that prompt.
''' </summary>
Class ctlPane_CA_Settings
    Public Event ShowHint(ByVal HintMsg As String)
    Public Event ShowCAOptions()

    Private WithEvents oTmrDelayedHint As Timers.Timer
    ''' <summary>
    ''' Text the timer shows when it fires; an empty string means the generic prompt.
    ''' </summary>
    Private sDelayedHint As String

    Private sHintbtnCustomize As String

    Private Sub btnCustomize_Click( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
        ) Handles btnCustomize.Click
        RaiseEvent ShowCAOptions()
    End Sub

    Private Sub btnCustomize_Enter( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
        ) Handles btnCustomize.Enter
        RaiseEvent ShowHint(sHintbtnCustomize)
    End Sub

    Private Sub btnCustomize_GotFocus( _
            ByVal sender As Object, _
            ByVal e As System.EventArgs _
        ) Handles btnCustomize.GotFocus
        RaiseEvent ShowHint("Check this button in order to customize the Code Analyzer features.")
    End Sub

    Private Sub SetHintVariables()
        sHintbtnCustomize = "Check this button in order to customize the Code Analyzer features."
    End Sub

    Private Sub btnCustomize_MouseMove( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs _
        ) Handles btnCustomize.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnCustomize)
    End Sub
    Private Sub ClearDescription( _
            ByVal X As Integer, _
            ByVal Y As Integer _
        )
        ' Passing no hint queues the empty string, so moving from the button onto the pane
        ' background brings back the generic prompt after the delay.
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint( _
            ByVal X As Integer, _
            ByVal Y As Integer, _
            Optional ByVal sHint As String = "" _
        )
        ' set delayed hint text  
        If (ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint)) AndAlso Not String.Equals(sHint, sDelayedHint) Then
            ' ShowDescription runs on every call and records the coordinates, but the timer
            ' restarts only when the hint differs from the one already pending, so repeated moves
            ' over the same control don't keep postponing its hint.
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer()
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            oTmrDelayedHint.Stop()
            ' Stop followed by Start restarts the full 500 ms wait.
            oTmrDelayedHint.Start()
        End If

    End Sub

    ''' <summary>
    ''' The pane is the timer's SynchronizingObject, so Elapsed and the ShowHint handlers run on the
    ''' UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping here makes the auto-resetting timer fire only once per Start.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        ' Static locals start at 0 and persist across calls; (-1, -1) returns True without being
        ' stored.
        Static iLastX As Integer
        Static iLastY As Integer

        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            If iLastX = X And iLastY = Y Then
                ShowDescription = False
            Else
                iLastX = X
                iLastY = Y
                ShowDescription = True
            End If
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription( _
            e.X, _
            e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ' sDelayedHint is still Nothing here, and String.Equals("", Nothing) is False, so this
        ' queues the empty hint and the generic prompt appears 500 ms after load.
        ClearDescription( _
            -1, _
            -1 _
        )
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        ' The timer exists only once a delayed hint has been queued.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Dispose()
        End If
    End Sub
End Class
