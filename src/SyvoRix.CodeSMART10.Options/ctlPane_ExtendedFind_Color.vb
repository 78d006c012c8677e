Imports System.Timers

Friend Class ctlPane_ExtendedFind_Color
    Public Event ShowHint(ByVal HintMsg As String)
    Private Const S_REG_KEY As String = "ExtendedFindReplace"
    Private m_bColorMatches As Boolean
    Private m_bTrimResults As Boolean
    Private m_bSettingsChanged As Boolean = False

    Public ReadOnly Property SettingsChanged() As Boolean
        Get
            Return m_bSettingsChanged
        End Get
    End Property

    Public Sub InitOptions()
        ' A default of 1 means a missing value shows as checked. Any stored non-zero number counts
        ' as on.
        chkColorMatches.Checked = CInt(GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ColorResultPane", 1)) <> 0
        chkTrimMatches.Checked = CInt(GlobalTypes.g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "TrimResults", 1)) <> 0
        ' Snapshot the loaded state so SaveOptions can tell whether anything changed.
        m_bColorMatches = chkColorMatches.Checked
        m_bTrimResults = chkTrimMatches.Checked
    End Sub

    Public Sub SaveOptions()
        GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ColorResultPane", IIf(chkColorMatches.Checked, 1, 0))
        GlobalTypes.g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "TrimResults", IIf(chkTrimMatches.Checked, 1, 0))
        ' Both values are written on every save. The flag compares against the snapshot from
        ' InitOptions; without that call the snapshot is False, False.
        If m_bColorMatches <> chkColorMatches.Checked Or _
           m_bTrimResults <> chkTrimMatches.Checked Then
            ' This flag is only ever set, never cleared, so once any save differs from the loaded
            ' values it stays True for the life of the pane.
            m_bSettingsChanged = True
        End If
    End Sub

    '*******************************************************************************
    'Purpose: Set text for status bar tips
    'Inputs:
    'Outputs:
    '*******************************************************************************
    Private Sub chkColorMatches_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkColorMatches.Enter
        ' Keyboard focus shows the hint at once, with no delay.
        RaiseEvent ShowHint(sHintchkColorMatches)
    End Sub

    '*******************************************************************************
    'Purpose: Set text for status bar tips
    'Inputs:
    'Outputs:
    '*******************************************************************************
    Private Sub chkTrimMatches_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTrimMatches.Enter
        RaiseEvent ShowHint(sHintchkTrim)
    End Sub

#Region "Show tooltips when mouse moves over the control"
    '*******************************************************************************
    'Purpose: Stores hint
    'Inputs:
    'Outputs:
    '*******************************************************************************
    Private WithEvents oTmrDelayedHint As Timers.Timer
    Private sDelayedHint As String

    'Hint variables
    Private sHintchkColorMatches As String
    Private sHintchkTrim As String

    '*******************************************************************************
    'Purpose: Set hint variables
    'Inputs:
    'Outputs:
    '*******************************************************************************
    Private Sub SetHintVariables()
        'Hint variables
        sHintchkColorMatches = "Check this option if you want to color the Extended Find and Replace 'Code' result list field corresponding to matches in strings and comments."
        sHintchkTrim = "Check this option to left trim whitespaces from the 'Code' result list field."
    End Sub

    '*******************************************************************************
    'Purpose: Sets a hint to be displayed
    'Inputs:
    'Outputs:
    '*******************************************************************************
    Private Sub chkTrimMatches_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkTrimMatches.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkTrim)
    End Sub

    '*******************************************************************************
    'Purpose: Sets a hint to be displayed
    'Inputs:
    'Outputs:
    '*******************************************************************************
    Private Sub chkColorMatches_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkColorMatches.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkColorMatches)
    End Sub

    '*******************************************************************************
    'Purpose: Clears the description panel at bottom of the dialog
    'Inputs:
    'Outputs:
    '*******************************************************************************
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    '*******************************************************************************
    'Purpose: Sets a delayed hint to be displayed when timer elapses
    'Inputs:
    'Outputs:
    '*******************************************************************************
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' X and Y are relative to whichever control raised the move, but the checkboxes and the
        ' pane share one stored last position, so a changed hint passes the check regardless.
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            ' Restart the delay only when the hint text changes. Moving within one checkbox keeps
            ' the pending hint on its original schedule, while an empty hint from the pane
            ' background counts as a change.
            If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    ' A Timers.Timer with the pane as SynchronizingObject raises Elapsed on the
                    ' UI thread, so ShowHint handlers run there too.
                    oTmrDelayedHint = New Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    oTmrDelayedHint.SynchronizingObject = Me
                Else
                    'Reset timer
                End If
                ' Stop then Start restarts the full 500 ms wait.
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    '*******************************************************************************
    'Purpose: Monitor the timer elapsed event to set the hint after delay (500 ms)
    '          so the user settles on a setting.
    'Inputs:
    'Outputs:
    '*******************************************************************************
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' AutoReset is left at its default, so stopping here makes each start fire once.
        oTmrDelayedHint.Stop()
        ' An empty hint means the mouse is off every setting, so the general prompt is shown.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    '*******************************************************************************
    'Purpose: Determine whether to update settings description text
    'Inputs:
    'Outputs:
    '*******************************************************************************
    Private mX As Int32
    Private mY As Int32
    ''' <summary>
    ''' The stored position starts at 0, 0, so a first move reported at exactly 0, 0 is skipped.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Int32 = -1, Optional ByVal Y As Int32 = -1) As Boolean
        ' (-1, -1) always passes and leaves the stored position untouched.
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf (mX = X And mY = Y) Then
            'Same cell skip the update to prevent blinking
            ShowDescription = False
        Else
            'Keep track of last mouse move and update
            mX = X
            mY = Y
            ShowDescription = True
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    '*******************************************************************************
    'Purpose: Set hint variables
    'Inputs:
    'Outputs:
    '*******************************************************************************
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        'Set initial description. Will change as mouse moves over each setting.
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
