' Options pane that sends short help texts through the ShowHint event and opens the Naming
' Standards Manager from its button. Mouse movement over the button or the pane goes to
' SetDelayedHint, which restarts a 500 ms timer whenever the hint text changes. A hint is
' therefore raised only after the pointer stays on one target, while focusing the button raises
' its hint at once. Load must run SetHintVariables before any hint is requested, and then queues
' the default prompt.
Imports SyvoRix.CodeSMART2008_2K5.Globals

Friend Class ctlPane_Naming_Standards

    Public Event ShowHint(ByVal HintMsg As String)

    Private Sub btnStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Enter
        ' Keyboard focus shows the hint at once, without the timer delay.
        RaiseEvent ShowHint(sHintStandards)
    End Sub

    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String
    Private sHintStandards As String

    Private Sub SetHintVariables()
        sHintStandards = "Click to open the Naming Standards Manager."
    End Sub

    Private Sub btnStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnStandards.MouseMove
        SetDelayedHint(e.X, e.Y, sHintStandards)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Nothing changes when the mouse reports the same point and hint as the previous call.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub
        ' The Nothing test catches the first call, when no hint has been queued yet; after that,
        ' the timer restarts only when the text changes.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                ' Elapsed is raised on the pane's UI thread, where ShowHint subscribers run.
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop followed by Start restarts the 500 ms countdown from zero.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()
        ' An empty hint, as queued by ClearDescription, shows the default prompt instead.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    'Checks the curent mouse position and evaluates if ShowDescription should be shown again
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iOldX As Integer
        Static iOldY As Integer
        ' (-1, -1) returns True without recording the point; for example, a call with (10, 5)
        ' right after another call with (10, 5) returns False.
        If X = -1 And Y = -1 Then
            Return True
        End If
        If iOldX = X And iOldY = Y Then
            Return False
        End If
        iOldX = X
        iOldY = Y
        Return True
    End Function


    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    Private Sub btnStandards_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        Try
            Dim oStandardsManager As New Standards.StandardsManager(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer, g_oWorkspace)
            oStandardsManager.ShowManager()
            oStandardsManager = Nothing
        Catch exp As Exception
            Utils.ExceptionMessage("Exception when opening the 'Naming Standards Manager' dialog.", exp)
        End Try
    End Sub

End Class
