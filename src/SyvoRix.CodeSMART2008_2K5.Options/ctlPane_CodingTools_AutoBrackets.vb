' Settings pane that loads and saves five AutoBrackets on/off flags as 0/1 integers under the
' AutoBrackets key of the HKCU settings object, and reports explanatory text through the ShowHint
' event. When focus enters a checkbox, the hint is raised at once. Mouse movement goes through
' SetDelayedHint instead, which waits 500 ms after the hint changes before raising it.
' ShowDescription remembers the last mouse point so that repeated events at the same spot are
' ignored.
Imports VB = Microsoft.VisualBasic

Friend Class ctlPane_CodingTools_AutoBrackets

  Event ShowHint(ByVal HintMsg As String)

  'consts
  Const S_REG_KEY As String = "AutoBrackets"

  Sub InitOptions()
    With GlobalTypes.g_oAppSettings_HKCU
      ' A missing value defaults to 0, so its box starts unchecked. CInt then CBool turns any
      ' nonzero stored value into True. Setting Checked here fires CheckedChanged only when the
      ' value actually changes.
      chkAutoBrackets.Checked = CBool(CInt(.GetSetting(S_REG_KEY, "EnableAutoBrackets", 0)))
      chkRound.Checked = CBool(CInt(.GetSetting(S_REG_KEY, "EnableRound", 0)))
      chkSquare.Checked = CBool(CInt(.GetSetting(S_REG_KEY, "EnableSquare", 0)))
      chkCurly.Checked = CBool(CInt(.GetSetting(S_REG_KEY, "EnableCurly", 0)))
      chkQuote.Checked = CBool(CInt(.GetSetting(S_REG_KEY, "EnableQuote", 0)))

    End With

  End Sub

  Sub SaveOptions()

    With GlobalTypes.g_oAppSettings_HKCU
      ' Each flag is written as 1 or 0 so that InitOptions can read it back through CInt and
      ' CBool.
      .SaveSetting(S_REG_KEY, "EnableAutoBrackets", VB.IIf(chkAutoBrackets.Checked, 1, 0))
      .SaveSetting(S_REG_KEY, "EnableRound", VB.IIf(chkRound.Checked, 1, 0))
      .SaveSetting(S_REG_KEY, "EnableSquare", VB.IIf(chkSquare.Checked, 1, 0))
      .SaveSetting(S_REG_KEY, "EnableCurly", VB.IIf(chkCurly.Checked, 1, 0))
      .SaveSetting(S_REG_KEY, "EnableQuote", VB.IIf(chkQuote.Checked, 1, 0))
    End With

  End Sub

  Private Sub chkAutoBrackets_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoBrackets.CheckedChanged
    ' The four per-pair boxes can only be edited while the master box is checked. Their Checked
    ' values are kept either way.
    chkRound.Enabled = chkAutoBrackets.Checked
    chkSquare.Enabled = chkAutoBrackets.Checked
    chkCurly.Enabled = chkAutoBrackets.Checked
    chkQuote.Enabled = chkAutoBrackets.Checked
  End Sub

  Private Sub chkAutoBrackets_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoBrackets.Enter
    RaiseEvent ShowHint(sHintchkAutoBrackets)
  End Sub

  Private Sub chkCustomEnables_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRound.Enter, chkSquare.Enter, chkCurly.Enter, chkQuote.Enter
    RaiseEvent ShowHint(sHintchkCustomEnables)
  End Sub

  'this will be used to calculate delayed hint for what is This?

  Private WithEvents oTmrDelayedHint As System.Timers.Timer

  Private sDelayedHint As String

  Private sHintchkAutoBrackets As String
  Private sHintchkCustomEnables As String

  Private Sub SetHintVariables()
    sHintchkAutoBrackets = "Check this option in order to turn on the AutoBrackets feature."
    sHintchkCustomEnables = "Check this option to turn the AutoBrackets feature on only for the indicated character pair."
  End Sub

  Private Sub chkAutoBrackets_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAutoBrackets.MouseMove
    SetDelayedHint(e.X, e.Y, sHintchkAutoBrackets)
  End Sub
  
  Private Sub chkCustomEnables_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkRound.MouseMove, chkSquare.MouseMove, chkCurly.MouseMove, chkQuote.MouseMove
    SetDelayedHint(e.X, e.Y, sHintchkCustomEnables)
  End Sub

  Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
    'clear the hint
    SetDelayedHint(X, Y, "")
  End Sub

  Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
    ' ShowDescription runs first on every call and records the new point. The call ends early only
    ' when the mouse has not moved and the hint is unchanged.
    If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
    ' The timer restarts only on first use or for a different hint. For example, moving from
    ' chkRound to chkSquare keeps the same hint, so the running countdown continues.
    If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
      sDelayedHint = sHint
      If oTmrDelayedHint Is Nothing Then
        oTmrDelayedHint = New System.Timers.Timer
        oTmrDelayedHint.Interval = 500 'ms
        ' This makes Elapsed run on this control's UI thread, so ShowHint is raised on the same
        ' thread as the controls.
        oTmrDelayedHint.SynchronizingObject = Me
      End If
      oTmrDelayedHint.Stop()
      oTmrDelayedHint.Start()
    End If
  End Sub

  Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
    'Set the keyboard hint
    On Error Resume Next
    ' Stopping the timer here makes it fire once per restart rather than every 500 ms.
    oTmrDelayedHint.Stop()
    If sDelayedHint.Length > 0 Then
      RaiseEvent ShowHint(sDelayedHint)
    Else
      ' An empty hint, set through ClearDescription, shows the default prompt.
      RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
    End If
    On Error GoTo 0
  End Sub

  Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
    ' These are static, so one stored point is shared by all callers. Coordinates are relative to
    ' whichever control raised the mouse event.
    Static lX As Integer, lY As Integer

    ' The point (-1,-1) always passes and leaves the stored point unchanged.
    If X = -1 And Y = -1 Then
      ShowDescription = True
    'If the values passed DO match the current member values do NOT display desc
    ElseIf lX = X And lY = Y Then
      ShowDescription = False
    Else
      lX = X
      lY = Y
      ShowDescription = True
    End If

  End Function

  ' /// on mouse move, clear the description -- added on 06/18/2003
  Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
    ' Moving over the pane background passes an empty hint, which restores the default prompt
    ' after the delay.
    ClearDescription(e.X, e.Y)
  End Sub
  
  Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Hint strings must be set before ClearDescription runs. On that first call sDelayedHint is
    ' Nothing, so the timer starts and the default prompt appears about 500 ms after load.
    On Error Resume Next

    'initialize tooltips
    SetHintVariables()

    'clear them
    ClearDescription(-1, -1)
  End Sub

End Class
