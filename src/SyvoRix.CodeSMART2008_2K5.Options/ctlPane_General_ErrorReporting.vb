' An options page for error reporting: it loads the report-errors, logging and debug-trace flags
' and the log size limit from the "General" key of g_oAppSettings_HKCU into its controls, and
' writes them back on request. The log size is forced into the range 1 to 99999, falling back to
' 512. Help text goes out through the ShowHint event: focusing a control raises it at once, while
' mouse movement goes through SetDelayedHint and a 500 ms timer. Load must run SetHintVariables
' before any hint is raised.
Imports EnvDTE

Friend Class ctlPane_General_ErrorReporting

  Const S_REG_KEY As String = "General"

  Public Event ShowHint(ByVal HintMsg As String)

  ''' <summary>
  ''' Created on first use in SetDelayedHint; WithEvents hooks up the Elapsed handler when it is
  ''' assigned.
  ''' </summary>
  Private WithEvents oTmrDelayedHint As Timers.Timer
  ''' <summary>
  ''' Hint waiting for the timer. It is Nothing until the first SetDelayedHint call, and an empty
  ''' string means the generic prompt is shown.
  ''' </summary>
  Private sDelayedHint As String

  Private sHintText1 As String
  Private sHintchkReportErrors As String
  Private sHintchkLogging As String

  '********************************************************************************************************
  'InitOptions
  '********************************************************************************************************
  Public Sub InitOptions()

    With g_oAppSettings_HKCU
      ' A stored nonzero value becomes Checked. Reporting and logging default to on (1), and debug
      ' trace defaults to off (0).
      chkReportErrors.Checked = CInt(.GetSetting(S_REG_KEY, "ReportErrors", 1))
      chkLogging.Checked = CInt(.GetSetting(S_REG_KEY, "Logging", 1))
      chkDebugTrace.Checked = CInt(.GetSetting(S_REG_KEY, "DebugLog", 0))
      Text1.Text = CStr(.GetSetting(S_REG_KEY, "LogFileSize", "512"))

      Dim sFolder As String = ""
      With New CyvaTor.CSuppGlobal()
        sFolder = .MyCsDocsFolder
      End With
      ' No separator is inserted, so the path shown is only well formed if the folder string
      ' already ends with one.
      lblLogFileLocation.Text = sFolder & "ErrorLog.txt"
      ' Setting Checked in code does not raise Click, so the handler is called by hand to make the
      ' size field's enabled state match the loaded value.
      chkLogging_Click(chkLogging, System.EventArgs.Empty)

    End With
  End Sub

  '********************************************************************************************************
  'SaveOptions
  '********************************************************************************************************
  Public Sub SaveOptions()
    Dim sAmount As String = ""
    sAmount = Me.Text1.Text
    ' Non-numeric text or any value outside 1 to 99999 is stored as "512". For example, "0" and
    ' "100000" become "512", while "99999" is kept.
    If IsNumeric(sAmount) Then
      If Not ((Val(sAmount) > 0) And (Val(sAmount) < 100000)) Then sAmount = "512"
    Else
      sAmount = "512"
    End If
    With g_oAppSettings_HKCU
      ' Written as 1 or 0 so that the CInt read in InitOptions gives back the same checked state.
      .SaveSetting(S_REG_KEY, "ReportErrors", IIf(chkReportErrors.Checked, 1, 0))
      .SaveSetting(S_REG_KEY, "Logging", IIf(chkLogging.Checked, 1, 0))
      .SaveSetting(S_REG_KEY, "DebugLog", IIf(chkDebugTrace.Checked, 1, 0))
      .SaveSetting(S_REG_KEY, "LogFileSize", sAmount)
    End With
  End Sub

  '********************************************************************************************************
  'UserControl_Initialize
  '********************************************************************************************************
  Private Sub UserControl_Initialize()

  End Sub

  '********************************************************************************************************
  'Text1.GotFocus
  '********************************************************************************************************
  Private Sub Text1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text1.Enter
    ' Focus shows the hint immediately without the timer, then selects all the text so typing
    ' replaces it.
    RaiseEvent ShowHint(sHintText1)
    With Text1
      .SelectionStart = 0
      .SelectionLength = Text1.Text.Length
    End With
  End Sub
  Private Sub Text1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text1.Leave
    Dim lAmount As Long = 0
    Try
      ' If the conversion fails, including on overflow, lAmount stays 0, which fails the range
      ' test. For example, "abc" and "150000" both reset to "512".
      lAmount = CInt(Text1.Text)
    Catch
    End Try
    If Not ((lAmount > 0) And (lAmount < 100000)) Then Text1.Text = "512"
  End Sub

  '********************************************************************************************************
  'chkLogging.Click
  '
  'Also disable the filesize settings if user disables logging option.
  '********************************************************************************************************
  Private Sub chkLogging_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLogging.Click
    ' The size box, its label and the log location are only usable while logging is checked.
    Text1.Enabled = chkLogging.Checked
    Label3.Enabled = chkLogging.Checked
    lblLogFileLocation.Enabled = chkLogging.Checked
  End Sub

  Private Sub ctlPane_General_ErrorReporting_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
    ' Resize places Text1 relative to Label1 instead, so its final position depends on which of
    ' the two events ran last.
    Text1.Left = Label3.Left + Label3.Width
  End Sub

  Private Sub ctlPane_Other_EH_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    On Error Resume Next
    With Text1
      .Left = Label1.Left + Label1.Width + 120
    End With

  End Sub

  ''' <summary>
  ''' The same range check runs again after validation, so a value is corrected even without a
  ''' Leave.
  ''' </summary>
  Private Sub Text1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text1.Validated
    Dim lAmount As Long = 0
    Try
      lAmount = CInt(Text1.Text)
    Catch
    End Try
    If Not ((lAmount > 0) And (lAmount < 100000)) Then Text1.Text = "512"
  End Sub

  '********************************************************************************************************
  'Check boxes
  '********************************************************************************************************
  Private Sub chkReportErrors_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkReportErrors.Enter
    RaiseEvent ShowHint(sHintchkReportErrors)
  End Sub
  Private Sub chkLogging_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLogging.Enter
    RaiseEvent ShowHint(sHintchkLogging)
  End Sub

#Region "Description code"

#Region "Delayed hint code"

  '********************************************************************************************************
  'oTmrDelayedHint_Elapsed
  '********************************************************************************************************
  Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
    On Error Resume Next
    ' Stopping here makes each SetDelayedHint produce exactly one hint.
    oTmrDelayedHint.Stop()
    If sDelayedHint.Length > 0 Then
      RaiseEvent ShowHint(sDelayedHint)
    Else
      ' An empty pending hint, which comes from mouse movement over the pane itself, restores the
      ' generic prompt.
      RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
    End If
  End Sub

#End Region

#Region "Description code"

  'Set description variables
  Private Sub SetHintVariables()

    ' These must be filled before any hint is raised. Me_Load does this.
    sHintText1 = "Enter here the maximum size (in Kb) of the 'ErrorLog.txt' file."

    sHintchkReportErrors = "Check this option if you want CodeSMART to immediately pop up an error dialog box containing detailed information about the error that occurred."

    sHintchkLogging = "With this option checked, CodeSMART will write information about errors and other events to the 'ErrorLog.txt' file (this one is created in the 'My CodeSMART Files' folder)."
  End Sub

  Private Sub Text1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Text1.MouseMove
    Me.SetDelayedHint(e.X, e.Y, sHintText1)
  End Sub

  Private Sub chkReportErrors_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkReportErrors.MouseMove
    Me.SetDelayedHint(e.X, e.Y, sHintchkReportErrors)
  End Sub

  Private Sub chkLogging_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkLogging.MouseMove
    Me.SetDelayedHint(e.X, e.Y, sHintchkLogging)
  End Sub

  '********************************************************************************************************
  'ClearDescription
  '********************************************************************************************************
  Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
    SetDelayedHint(X, Y, "")
  End Sub

  Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
    ' ShowDescription always runs first, so it records the position even when the call exits here.
    ' The call is ignored only when the mouse has not moved and the hint is unchanged.
    If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
    ' The timer restarts only when the hint changes, so moving within one control does not
    ' postpone its hint. Hovering Text1 starts the timer; further moves over Text1 leave it
    ' running; moving onto the pane sets "" and restarts it, so the generic prompt appears 500 ms
    ' later.
    If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
      sDelayedHint = sHint
      If oTmrDelayedHint Is Nothing Then
        oTmrDelayedHint = New System.Timers.Timer
        oTmrDelayedHint.Interval = 500
        ' Elapsed is marshalled onto this control's thread, so ShowHint is raised on the UI
        ' thread.
        oTmrDelayedHint.SynchronizingObject = Me
      End If
      oTmrDelayedHint.Stop()
      oTmrDelayedHint.Start()
    End If
  End Sub


  '********************************************************************************************************
  'ShowDescription
  '********************************************************************************************************
  Dim m_iLastX As Integer, m_iLastY As Integer
  ''' <summary>
  ''' The pair -1,-1 always returns True and is not recorded as a position.
  ''' </summary>
  Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
    If X = -1 And Y = -1 Then
      ShowDescription = True
    Else
      ' Coordinates are relative to whichever control sent them, so the same X,Y on two different
      ' controls counts as no movement. SetDelayedHint still proceeds when the hint differs.
      If m_iLastX = X And m_iLastY = Y Then
        ShowDescription = False
      Else
        m_iLastX = X
        m_iLastY = Y
        ShowDescription = True
      End If
    End If
  End Function

  Private Sub Me_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
    ClearDescription(e.X, e.Y)
  End Sub

  Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    On Error Resume Next
    SetHintVariables()
    ' sDelayedHint is still Nothing here, so this sets it to "" and starts the timer. The generic
    ' prompt then appears 500 ms after loading.
    ClearDescription(-1, -1)
  End Sub

#End Region

#End Region


End Class
