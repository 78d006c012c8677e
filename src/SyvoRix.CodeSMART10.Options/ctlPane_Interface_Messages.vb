' Lets the user turn the ShowInOutputPane setting on or off, and raises ShowHint with status-bar
' help text. Keyboard focus on the checkbox shows its hint at once. Mouse moves go through
' SetDelayedHint instead, which restarts a shared 500 ms timer; when the timer fires, the latest
' chosen hint is raised. ShowDescription's static last position and the sDelayedHint field persist
' between moves.
Imports System.Timers

Friend Class ctlPane_Interface_Messages

    Public Event ShowHint(ByVal HintMsg As String)
    Const S_REG_KEY As String = "Settings"

    'Option Description Variables
    Private WithEvents oTmrDelayedHint As System.Timers.Timer  'Status Bar Delayed Hint Timer
    Private sDelayedHint As String

    Private sHintchkOpSplashMsg As String

    Public Sub InitOptions()

        ' A missing value falls back to 1, so the box starts checked; any nonzero stored value
        ' also counts as checked.
        chkOpSplashMsg.Checked = CInt(GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowInOutputPane", 1)) <> 0

    End Sub

    Public Sub SaveOptions()

        GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowInOutputPane", IIf(chkOpSplashMsg.Checked, 1, 0))

    End Sub

    Private Sub chkOpSplashMsg_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOpSplashMsg.Enter
        RaiseEvent ShowHint(sHintchkOpSplashMsg)
    End Sub

    'Structures the text that will be displayed in the Status Bar
    Private Sub SetHintVariables()
        sHintchkOpSplashMsg = "Check this option if you want CodeSMART to automatically activate its output window pane when adding status text to it."
    End Sub

    Private Sub chkOpSplashMsg_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkOpSplashMsg.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkOpSplashMsg)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

        SetDelayedHint(X, Y, "")

    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' Or evaluates both sides, so ShowDescription always records the new position; the next
        ' line then lets only a changed hint through, so moving within one control never restarts
        ' the timer.
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            If String.Equals(sHint, sDelayedHint) Then Return
            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start restarts the 500 ms countdown, so only the last hint chosen within
            ' that span gets raised.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub

    ''' <summary>
    ''' The pane is the SynchronizingObject, so Elapsed and the ShowHint handlers run on the UI
    ''' thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next
        
        ' Stopping here gives each Start a single Elapsed, since the timer otherwise repeats.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        Static lastX As Integer
        Static lastY As Integer

        ' The pair -1,-1 always counts as moved and leaves the stored position unchanged.
        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            ' The statics start at 0, so a first real call at (0,0) reports no movement.
            If lastX = X And lastY = Y Then
                ShowDescription = False
            Else
                lastX = X
                lastY = Y
                ShowDescription = True
            End If
        End If

    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ' sDelayedHint starts as Nothing, which is not equal to "", so this starts the timer and
        ' the generic prompt appears 500 ms after loading.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

End Class
