Option Strict Off
Option Explicit On

Imports SolvaRen.CAppSettingsClass
Friend Class ctlPane_Tips_Status

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Modify for each Add-In"
    Private Const S_REG_KEY As String = "PropertyTips"

    Public Sub InitOptions()
        ' A missing setting defaults to 1 (enabled). Any nonzero value counts as enabled.
        chkOpEnablePropTips.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Enabled", 1)) <> 0
    End Sub

    Public Sub SaveOptions()

        With g_oAppSettings_HKCU
            .SaveSetting(S_REG_KEY, "Enabled", IIf(chkOpEnablePropTips.Checked, 1, 0))
        End With
    End Sub

    Public Event ShowHint(ByVal HintMsg As String)
    Private sDelayedHint As String

    'One health message per namespace. One member per control + member
    '    They should NEVER have more then 125 characters including spaces and punctuation
    'Vague references like "this" should be avoided since the property isn't always apparent
    'The best solution is to create an array that's loaded at runtime if we have more then 25 items
    Private sHintchkOpEnablePropTips As String

    Private Sub chkOpEnablePropTips_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkOpEnablePropTips.Enter
        RaiseEvent ShowHint(sHintchkOpEnablePropTips)
    End Sub

    Private Sub SetHintVariables()
        sHintchkOpEnablePropTips = "Check this option if you want CodeSMART to display Property Tips in the active designer window."
    End Sub

    Private Sub chkOpEnablePropTips_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles chkOpEnablePropTips.MouseMove
        Call SetDelayedHint(eventArgs.X, eventArgs.Y, sHintchkOpEnablePropTips)
    End Sub
#End Region
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' A repeat at the same mouse position with the same hint is ignored. -1, -1 always passes.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub

        ' Parsed as (sHint = sDelayedHint) = False, so the timer restarts only when the hint text
        ' changes. Nothing and "" compare equal here, so the unset hint is tested on its own and
        ' an empty hint before any other hint still starts the timer.
        If sHint = sDelayedHint = False OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer 'this timer will generate an event if no mousemove code event fires
                oTmrDelayedHint.Interval = 500 'control how often the timer fires by setting its interval to 1/2 second
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            ' Stop then Start restarts the countdown, so the hint appears only after it stays
            ' unchanged for 500 ms.
            oTmrDelayedHint.Stop() 'need to use this to keep timer from firing
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping here makes each restart raise at most one hint instead of one every 500 ms.
        oTmrDelayedHint.Stop() 'stop the timer

        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            ' An empty hint comes from the pane background and shows the general prompt.
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        'helper function to prevent duplicate description events
        Static LastX As Integer
        Static LastY As Integer

        ' -1, -1 leaves LastX and LastY unchanged. Both start at 0, so a first move at (0, 0)
        ' counts as a repeat.
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf LastX = X And LastY = Y Then
            ShowDescription = False
        Else
            LastX = X
            LastY = Y
            ShowDescription = True
        End If
    End Function

    Private Sub Me_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Call ClearDescription(eventArgs.X, eventArgs.Y)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' Hint texts must be set before any Enter or MouseMove handler reads them.
        Call SetHintVariables()
        Call ClearDescription(-1, -1)
    End Sub
End Class
