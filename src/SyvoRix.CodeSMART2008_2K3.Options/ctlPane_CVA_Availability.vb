''' <summary>
''' Shows a single on/off checkbox for the Code View Assistant, loading and saving it as a 1/0 user
''' setting through InitOptions and SaveOptions. It raises ShowHint to report help text for the
''' setting. When the checkbox gets focus, the hint is raised at once. Mouse movement goes through
''' SetDelayedHint, which holds the hint and restarts a 500 ms timer only when the text changes. The
''' timer's Elapsed handler then raises the hint, or the general guidance when the hint is empty.
''' </summary>
Friend Class ctlPane_CVA_Availability
#Region "Declarations"
    ''' <summary>
    ''' The features pane uses the same key, so both panes keep their values in one settings
    ''' section.
    ''' </summary>
    Private Const S_REG_KEY As String = "Code View Assistant"

    ''' <summary>
    ''' Hint waiting on the timer. It stays Nothing until the first SetDelayedHint call, and the Is
    ''' Nothing test there relies on that.
    ''' </summary>
    Private sDelayedHint As String
    Private sHintchkEnable As String
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub


#Region "IPane Interface Implementations"
    Public Event ShowHint(ByVal HintMsg As String)


#Region "Delayed Hint"
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
#End Region

    Public Sub InitOptions()
        ' A missing value defaults to 1, so the feature starts enabled. Any nonzero stored value
        ' counts as checked.
        chkEnable.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Enabled", 1)) <> 0
    End Sub

    Public Sub SaveOptions()
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Enabled", IIf(chkEnable.Checked, 1, 0))
    End Sub

#End Region

    Private Sub chkEnable_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnable.Enter
        ' Gaining keyboard focus shows the hint at once, without the mouse delay.
        RaiseEvent ShowHint(sHintchkEnable)
    End Sub

    Private Sub SetHintVariables()
        sHintchkEnable = "Check to enable Code View Assistant."
    End Sub

    Private Sub chkEnable_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnable.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnable)
    End Sub

#Region "Displaying Help"
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        'If indicated that a hint needn't be set, then just exit.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub

        ' Only a change of hint text restarts the timer. Moving within the same control leaves the
        ' countdown alone. On load, sHint is "" and sDelayedHint is Nothing, which VB compares as
        ' equal, so only the Is Nothing test starts the first countdown.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            ' Stop followed by Start restarts the full 500 ms wait, so quick movement across
            ' controls shows only the last hint reached.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The timer's SynchronizingObject is the pane, so this runs on the UI thread. Stopping makes each
    ''' hint fire once, and an empty hint shows the general guidance.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static lastY As Integer
        Static lastX As Integer
        ' The load call passes (-1, -1). It returns True and leaves the stored position unchanged.
        If X = -1 And Y = -1 Then
            ShowDescription = True

            Exit Function
        End If

        ' lastX and lastY are Static, so they persist per pane and start at 0. A repeat of the
        ' previous position returns False.
        If lastX = X And lastY = Y Then
            ShowDescription = False
        Else
            lastX = X
            lastY = Y
            ShowDescription = True
        End If
    End Function

#End Region

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Moving over the pane itself queues an empty hint, which becomes the general guidance
        ' after the delay.
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stopping and disposing the timer here keeps Elapsed from raising hints for a disposed
        ' pane.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

End Class
