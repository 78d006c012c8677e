' Turns mouse and focus activity on the Code Analyzer settings pane into ShowHint events, and
' raises ShowCAOptions when the customize button is clicked. Mouse moves reach SetDelayedHint,
' which stores the pending hint and restarts a 500 ms timer only when the hint text changes. The
' timer's Elapsed handler then raises that hint or a default prompt. Load must call
' SetHintVariables before the button's hint field is read.
Imports System.Timers

Friend Class ctlPane_CA_Settings
  Public Event ShowHint(ByVal HintMsg As String)
    Public Event ShowCAOptions()

    Private Sub btnCustomize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCustomize.Click
        RaiseEvent ShowCAOptions()
    End Sub
    Private Sub btnCustomize_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomize.Enter
        RaiseEvent ShowHint(sHintbtnCustomize)
    End Sub
    Private Sub btnCustomize_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCustomize.GotFocus
        RaiseEvent ShowHint("Check this button in order to customize the Code Analyzer features.")
    End Sub

    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String

    Private sHintbtnCustomize As String

    Private Sub SetHintVariables()
        sHintbtnCustomize = "Check this button in order to customize the Code Analyzer features."
    End Sub

    Private Sub btnCustomize_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCustomize.MouseMove
        SetDelayedHint(e.X, e.Y, sHintbtnCustomize)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' ShowDescription runs first and records the new position as a side effect. The return
        ' happens only when both the position and the hint are unchanged.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Return
        ' Moving across the button from (3,4) to (5,4) passes the check above but keeps the same
        ' hint, so the timer is not restarted.
        If Not String.Equals(sHint, sDelayedHint) Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500.0
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start resets the countdown, so a hint appears 500 ms after the last
            ' change.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The pane is the timer's SynchronizingObject, so this and the ShowHint handlers run on the UI
    ''' thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()
        ' An empty hint comes from ClearDescription, which means the pointer is over the pane
        ' itself.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Private m_iLastX, m_iLastY As Integer
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        ' The (-1,-1) case returns True without updating the stored position.
        If X = -1 And Y = -1 Then
            Return True 'force message to show
        ElseIf m_iLastX = X And m_iLastY = Y Then
            Return False
        Else
            m_iLastX = X
            m_iLastY = Y
            Return True
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ' sDelayedHint starts as Nothing, which String.Equals treats as different from the empty
        ' hint. This starts the timer, and the default prompt shows after 500 ms.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

End Class
