' Reads and writes two font choices, one for Explorer tool windows and one for Results tool
' windows. Each is stored as 1 or 0 under Settings\Fonts and shown as a Default/Custom radio pair.
' A host calls InitOptions to fill the radios and SaveOptions to write them back. Pointer movement
' queues hint text on a 500 ms timer that raises ShowHint, while focus raises it at once.
Imports System.Timers


Public Class ctlPane_Interface_Font

  Private Const S_REG_KEY As String = "Settings\Fonts"

  Private _bExplorer As Boolean
  Private _bResults As Boolean

  Private WithEvents oTmrDelayedHint As Timers.Timer

  Public Event ShowHint(ByVal HintMsg As String)

  ''' <summary>
  ''' Hint waiting for the timer; it is Nothing before the first call, and an empty string means the
  ''' generic prompt.
  ''' </summary>
  Private sDelayedHint As String
  Private sHintradExplorer As String
  Private sHintradResults As String

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

#Region " Public -- External Subs & Functions "

  Public Sub InitOptions()
    _bExplorer = True
    Try
      ' A missing value defaults to 1, so Custom is selected unless a 0 was saved; a nonzero
      ' number converts to True.
      _bExplorer = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Explorer", 1)
    Catch
    End Try
    radExplorerDefault.Checked = (_bExplorer = False)
    radExplorerCustom.Checked = _bExplorer

    _bResults = False
    Try
      ' A missing value defaults to 0, the default font. If the read throws, the False set above
      ' stays.
      _bResults = g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Results", 0)
    Catch
    End Try
    radResultDefault.Checked = (_bResults = False)
    radResultCustom.Checked = _bResults

  End Sub

  Public Sub SaveOptions()

    ' Only the Custom radio is tested, giving 1 for custom and 0 for default, which InitOptions
    ' reads back.
    g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Explorer", IIf(radExplorerCustom.Checked = True, 1, 0))

    g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Results", IIf(radResultCustom.Checked = True, 1, 0))

  End Sub

#End Region

#Region " Hint Pane -- Helper Subs & Functions "

  Private Sub SetHintVariables()
    sHintradExplorer = "Use these options to specify whether or not CodeSMART should apply the Visual Studio 'Dialogs and Tool Windows' font style to its Explorer toolwindows, instead of the 'Tahoma' default font."
    sHintradResults = "Use these options to specify whether or not CodeSMART should apply the Visual Studio 'Dialogs and Tool Windows' font style to its Results toolwindows, instead of the 'Tahoma' default font."
  End Sub

  Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
    SetDelayedHint(X, Y, "")
  End Sub

  Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
    ' ShowDescription always runs first, as the left operand, so the pointer position is recorded
    ' even when this call exits.
    If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub

    ' An unchanged hint leaves the timer running, so moving within the same control does not delay
    ' its hint again.
    If sDelayedHint IsNot Nothing AndAlso sHint = sDelayedHint Then Exit Sub

    sDelayedHint = sHint

    If oTmrDelayedHint Is Nothing Then
      oTmrDelayedHint = New Timers.Timer
      oTmrDelayedHint.Interval = 500
      ' Makes Elapsed run on this control's thread, so ShowHint handlers can update controls.
      oTmrDelayedHint.SynchronizingObject = Me
    End If

    ' Restarting the countdown means that quickly crossing several controls shows only the last
    ' hint, 500 ms after it changed.
    oTmrDelayedHint.Stop()
    oTmrDelayedHint.Start()
  End Sub

  Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
    On Error Resume Next

    ' Stopping here makes each queued hint fire a single time.
    oTmrDelayedHint.Stop()

    If sDelayedHint.Length > 0 Then
      RaiseEvent ShowHint(sDelayedHint)
    Else
      RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
    End If
  End Sub

  Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
    Dim bShow As Boolean
    Static nSameX As Integer
    Static nSameY As Integer

    ' (-1, -1) always counts as a move and is not recorded; otherwise a repeat of the last
    ' recorded position returns False, e.g. (10, 5) twice gives True then False.
    If X = -1 And Y = -1 Then
      bShow = True
    ElseIf nSameX = X And nSameY = Y Then
      'Dont waste the event if the mouse has not really moved
      bShow = False
    Else
      nSameX = X
      nSameY = Y
      bShow = True
    End If

    Return bShow
  End Function

  Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    ClearDescription(e.X, e.Y)
  End Sub

  Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    On Error Resume Next

    SetHintVariables()
    ' Runs after the hint texts are set; the empty hint passes both checks in SetDelayedHint, so
    ' the generic prompt appears after 500 ms.
    ClearDescription(-1, -1)
  End Sub

  Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    If oTmrDelayedHint IsNot Nothing Then
      oTmrDelayedHint.Stop()
      oTmrDelayedHint.Dispose()
      oTmrDelayedHint = Nothing
    End If
  End Sub

  Private Sub radExplorer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radExplorerDefault.Enter, radExplorerCustom.Enter
    ' Focus shows the hint immediately, skipping the timer.
    RaiseEvent ShowHint(sHintradExplorer)
  End Sub

  Private Sub radExplorer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radExplorerDefault.MouseMove, radExplorerCustom.MouseMove
    SetDelayedHint(e.X, e.Y, sHintradExplorer)
  End Sub

  Private Sub radResult_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radResultDefault.Enter, radResultCustom.Enter
    RaiseEvent ShowHint(sHintradResults)
  End Sub

  Private Sub radResult_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radResultDefault.MouseMove, radResultCustom.MouseMove
    SetDelayedHint(e.X, e.Y, sHintradResults)
  End Sub

#End Region

End Class
