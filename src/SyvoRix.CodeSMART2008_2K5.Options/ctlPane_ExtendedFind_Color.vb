''' <summary>
''' Options pane that loads two checkbox settings (coloring and left-trimming of the 'Code' result
''' field) from the HKCU settings store under one key, writes them back, and reports whether they
''' changed. It also feeds a hint area through ShowHint. Focusing a checkbox raises its hint at
''' once, while mouse movement schedules a hint through a 500 ms timer. InitOptions must run before
''' SaveOptions, because SaveOptions compares against the values InitOptions captured.
''' </summary>
Friend Class ctlPane_ExtendedFind_Color
    Private Const S_REG_KEY As String = "ExtendedFindReplace"

    Public Event ShowHint(ByVal HintMsg As String)

    Public ReadOnly Property SettingsChanged() As Boolean
        Get
            Return m_bSettingsChanged
        End Get
    End Property

    Private m_bColorMatches As Boolean
    Private m_bTrimResults As Boolean
    ''' <summary>
    ''' Only ever set to True and never reset, so once a save changes anything it stays True for the
    ''' pane's lifetime.
    ''' </summary>
    Private m_bSettingsChanged As Boolean = False
    Public Sub InitOptions()
        ' A missing value defaults to 1, so both options start checked; any nonzero stored value
        ' counts as checked.
        Me.chkColorMatches.Checked = _
            CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, _
                                           "ColorResultPane", 1)) <> 0

        Me.chkTrimMatches.Checked = _
            CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, _
                                           "TrimResults", 1)) <> 0

        ' Snapshot of the loaded state, which SaveOptions uses to detect a change.
        m_bColorMatches = Me.chkColorMatches.Checked
        m_bTrimResults = Me.chkTrimMatches.Checked
    End Sub
    Public Sub SaveOptions()
        With g_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, _
                         "ColorResultPane", _
                         IIf(Me.chkColorMatches.Checked, 1, 0))

            .SaveSetting(S_REG_KEY, _
                         "TrimResults", _
                         IIf(Me.chkTrimMatches.Checked, 1, 0))
        End With

        ' Both settings are written in any case; the flag is raised only if either box differs
        ' from the snapshot.
        If (m_bColorMatches <> Me.chkColorMatches.Checked) Or (m_bTrimResults <> Me.chkTrimMatches.Checked) Then
            m_bSettingsChanged = True
        End If
    End Sub
    Private Sub chkColorMatches_Enter(sender As Object, e As System.EventArgs) Handles chkColorMatches.Enter
        RaiseEvent ShowHint(sHintchkColorMatches)
    End Sub
    Private Sub chkTrimMatches_Enter(sender As Object, e As System.EventArgs) Handles chkTrimMatches.Enter
        RaiseEvent ShowHint(sHintchkTrim)
    End Sub
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String
    ''' <summary>
    ''' Filled by SetHintVariables on Load and Nothing until then.
    ''' </summary>
    Private sHintchkColorMatches, sHintchkTrim As String
    Private Sub SetHintVariables()
        sHintchkColorMatches = "Check this option if you want to color the Extended Find and Replace 'Code' result list field " & _
                                "corresponding to matches in strings and comments."
        sHintchkTrim = "Check this option to left trim whitespaces from the 'Code' result list field."
    End Sub
    Private Sub chkTrimMatches_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkTrimMatches.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkTrim)
    End Sub

    Private Sub chkColorMatches_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkColorMatches.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkColorMatches)
    End Sub
    ''' <summary>
    ''' Passing no hint leaves an empty one, so the timer will show the generic prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' If the mouse did not move and the hint is unchanged, the timer is left alone. For
        ' example, two moves to (5,5) over the same box make the second call return here.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then
            Return
        End If
        ' sDelayedHint is Nothing only before the first call. Stop then Start restarts the
        ' countdown, so only a hint that stays unchanged for 500 ms is raised.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub
    ''' <summary>
    ''' The SynchronizingObject is the pane, so this runs on the UI thread and ShowHint handlers
    ''' are raised there too.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()
        ' An empty hint, as set by ClearDescription, shows the generic prompt instead.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub
    ''' <summary>
    ''' Returns False only when the coordinates match the previous call's. (-1,-1) always returns
    ''' True and leaves the stored position unchanged.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static iLastX As Integer
        Static iLastY As Integer
        If X = -1 And Y = -1 Then   ' clear description
        ElseIf iLastX = X And iLastY = Y Then
            Return False
        Else
            iLastX = X
            iLastY = Y
        End If

        Return True
    End Function
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ' Schedules the generic prompt when the pane loads.
        ClearDescription(-1, -1)
    End Sub
End Class
