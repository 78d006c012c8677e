'ctlPane_CodingTools_AutoBrackets.vb
Imports System.Windows
Imports EnvDTE

''' <summary>
''' Options pane that loads and saves an AutoBrackets master switch and four per-pair switches as
''' 0/1 values under one settings key, and shows hint text for the focused or hovered checkbox.
''' InitOptions and SaveOptions are called by the host form, and the master checkbox's change
''' handler enables or disables the four pair checkboxes. Hints reach the host only through the
''' ShowHint event. Focus raises it at once, while mouse movement goes through SetDelayedHint, which
''' restarts a 500 ms timer whose Elapsed handler raises the hint. Me_Load fills the hint strings,
''' so hints raised before it carry Nothing.
''' </summary>
Friend Class ctlPane_CodingTools_AutoBrackets
    Private Const S_REG_KEY = "AutoBrackets"

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "General Stuff"
    Public Sub InitOptions()

        With g_oAppSettings_HKCU
            ' A missing value defaults to 0, so every box starts unchecked on first run, and any
            ' nonzero stored value counts as checked.
            chkAutoBrackets.Checked = CInt(.GetSetting(S_REG_KEY, "EnableAutoBrackets", 0)) <> 0
            chkRound.Checked = CInt(.GetSetting(S_REG_KEY, "EnableRound", 0)) <> 0
            chkSquare.Checked = CInt(.GetSetting(S_REG_KEY, "EnableSquare", 0)) <> 0
            chkCurly.Checked = CInt(.GetSetting(S_REG_KEY, "EnableCurly", 0)) <> 0
            chkQuote.Checked = CInt(.GetSetting(S_REG_KEY, "EnableQuote", 0)) <> 0
        End With
    End Sub

    ' Allows the calling frmOptions to tell this control to save its options.
    ' We do it this way because we care about what happens when OK is clicked on the main form.
    ' If we had it save automatically - that's what happens when Apply is clicked.
    Public Sub SaveOptions()

        With g_oAppSettings_HKCU
            ' Stores 1 or 0 so the CInt-and-compare read in InitOptions restores the same state.
            .SaveSetting(S_REG_KEY, "EnableAutoBrackets", IIf(chkAutoBrackets.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EnableRound", IIf(chkRound.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EnableSquare", IIf(chkSquare.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EnableCurly", IIf(chkCurly.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "EnableQuote", IIf(chkQuote.Checked, 1, 0))
        End With
    End Sub


#End Region
#Region "Code specific for this pane - here. make. comments."
    ''' <summary>
    ''' This fires only when Checked actually changes, so loading an unchecked value onto an already
    ''' unchecked master box leaves the pair boxes' Enabled state as it was.
    ''' </summary>
    Private Sub chkAutoBrackets_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoBrackets.CheckedChanged
        chkRound.Enabled = chkAutoBrackets.Checked
        chkSquare.Enabled = chkAutoBrackets.Checked
        chkCurly.Enabled = chkAutoBrackets.Checked
        chkQuote.Enabled = chkAutoBrackets.Checked
    End Sub
#End Region

    Public Event ShowHint(ByVal HintMsg As String)
    Private Sub chkAutoBrackets_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoBrackets.Enter
        RaiseEvent ShowHint(sHintchkAutoBrackets)
    End Sub
    ''' <summary>
    ''' One handler serves all four pair checkboxes, because they share a single hint.
    ''' </summary>
    Private Sub chkCustomEnables_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSquare.Enter, chkRound.Enter, chkCurly.Enter, chkQuote.Enter
        RaiseEvent ShowHint(sHintchkCustomEnables)
    End Sub

#Region "Show Hints"
    ''' <summary>
    ''' Created on the first hint request and released in Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As Timers.Timer
    ''' <summary>
    ''' The last hint queued. Comparing a new request against it keeps repeated moves over the same
    ''' control from restarting the countdown.
    ''' </summary>
    Dim sDelayedHint As String
    Dim sHintchkAutoBrackets As String
    Dim sHintchkCustomEnables As String

    Private Sub SetHintVariables()
        sHintchkAutoBrackets = "Check this option in order to turn on the AutoBrackets feature."
        sHintchkCustomEnables = "Check this option to turn the AutoBrackets feature on for the indicated character pair."
    End Sub

    Private Sub chkAutoBrackets_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAutoBrackets.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkAutoBrackets)
    End Sub
    Private Sub chkCustomEnables_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkSquare.MouseMove, chkRound.MouseMove, chkCurly.MouseMove, chkQuote.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkCustomEnables)
    End Sub

    ''' <summary>
    ''' Moving over the pane background queues an empty hint, which the Elapsed handler turns into
    ''' the default prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Or does not short-circuit, so ShowDescription always runs and records the mouse
        ' position. The timer restarts only when the hint text changes, so moving from chkRound to
        ' chkSquare, which share a hint, restarts nothing.
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            If Not String.Equals(sHint, sDelayedHint) Then
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    oTmrDelayedHint.SynchronizingObject = Me
                End If
                ' Stopping before starting resets the countdown, so the hint appears 500 ms after
                ' the last change.
                oTmrDelayedHint.Stop()

                oTmrDelayedHint.Start()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The pane is the SynchronizingObject, so Elapsed runs on the UI thread and ShowHint is
    ''' raised there.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping here makes the timer one-shot, so the same hint is not raised again every 500
        ' ms.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ' Limit description-display function calls to one per mouse cell - to prevent unnecessary flicker.
    Dim lMouseLastX As Integer
    Dim lMouseLastY As Integer
    ''' <summary>
    ''' For example, a call with (10,5) after (10,5) returns False, while (11,5) stores the new
    ''' position and returns True. The -1 defaults mean "no position".
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then ' always show description, if this is the case.
            ShowDescription = True
        ElseIf (lMouseLastX = X) And (lMouseLastY = Y) Then
            ShowDescription = False
        Else
            lMouseLastX = X
            lMouseLastY = Y
            ShowDescription = True
        End If
    End Function
#Region "RegisterScreen Hook to 'self' WindowProc"
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        SetHintVariables()
        ' The call without arguments returns True without touching the stored position, and the
        ' result is discarded.
        Call ShowDescription()
    End Sub

    ''' <summary>
    ''' Stopping and disposing the timer keeps Elapsed from firing against a disposed pane.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
#End Region
#End Region
End Class
