''' <summary>
''' Loads and saves one per-user option, "CreateDummyForTFS" under "Settings", into a checkbox, and
''' shows hint text for it. Mouse moves over the checkbox or the pane queue a hint and restart a 500
''' ms timer. When the timer elapses, ShowHint is raised with that hint, or with a default prompt
''' when the hint is empty. Load fills in the hint text and queues the first prompt.
''' </summary>
Friend Class ctlPane_TFS_Lockup
    Public Event ShowHint(ByVal HintMsg As String)
    Private Const S_REG_KEY As String = "Settings"

    Public Sub InitOptions()
        ' A missing value defaults to 1, so the option starts checked, and any nonzero stored
        ' value counts as checked.
        chkEnableTFS.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CreateDummyForTFS", 1)) <> 0
    End Sub

    Public Sub SaveOptions()
        With g_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "CreateDummyForTFS", IIf(chkEnableTFS.Checked, 1, 0))
        End With
    End Sub

    Private Sub chkEnableTFS_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableTFS.Enter
        ' Gaining focus raises the hint at once, without the timer delay.
        RaiseEvent ShowHint(sHintchkEnableTFS)
    End Sub


    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String

    Private sHintchkEnableTFS As String

    Private Sub SetHintVariables()
        sHintchkEnableTFS = "Check this option if you want CodeSMART to prevents Team Foundation Server SCC operation lockups."

    End Sub

    Private Sub chkEnableTFS_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableTFS.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableTFS)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Repeated moves at the same point with the same hint do nothing; (-1, -1) always passes.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        ' On the first call sDelayedHint is Nothing, so even an empty hint starts the timer; after
        ' that, the timer restarts only when the hint text changes.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer()
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stopping and then starting restarts the countdown, so the hint appears only 500 ms
            ' after the last change.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The SynchronizingObject is the pane, so this runs on the UI thread and ShowHint is raised
    ''' there too.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()
        ' An empty hint means the pointer is over the pane background rather than the checkbox.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Dim m_iLastX As Integer
    Dim m_iLastY As Integer
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        ' (-1, -1) always returns True and leaves the stored position unchanged.
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf m_iLastX = X And m_iLastY = Y Then
            ShowDescription = False
        Else
            m_iLastX = X
            m_iLastY = Y
            ShowDescription = True
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Queues an empty hint, which shows the default prompt once the delay ends.
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next

        'Set the description text for each option
        SetHintVariables()

        'Set the descriptions beside each option
        ClearDescription(-1, -1)

    End Sub

End Class
