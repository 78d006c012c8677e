Imports DraraRen
Imports SyvoRix.CodeSMART10.WebUpdate

Friend Class ctlPane_About_LD

  'Allows us to build the eventhandlers so we can send back changes as they occur
  Public Event ShowHint(ByVal HintMsg As String)
  Private WithEvents oTmrDelayedHint As System.Timers.Timer
  Private sDelayedHint As String
  Private sHintCommand1 As String
  Private sHintAxLinkEx1 As String
  Private iLastX, iLastY As Integer

  '=================================================
  ' This function maps the registry values and the
  ' visual values in the property sheet pages
  '=================================================
  Public Sub InitOptions()

    Dim oAppSettingsHKCU As CAppSettings = g_oAppSettings_HKCU
    Dim oAppSettingsHKLM As CAppSettings = g_oAppSettings_HKLM

    'Sets the revision level in version string
    Dim CurrentVersion As String = oAppSettingsHKLM.GetSetting("WebUpdate", "CurrentVersion", "10.5")
    Dim iMain As Integer = 0
    ' Splitting into at most two parts keeps everything after the first dot, so "10.5.3" gives
    ' "10" and "5.3" and shows "Version: 10.5.3".
    Dim VersionData() As String = CurrentVersion.Split(New Char() {"."c}, 2)
    Try
      iMain = CInt(VersionData(0))
    Catch
    End Try
    ' A major part below 10, or one that is not a number (iMain stays 0), falls back to "10.5".
    If iMain < 10 Then
      VersionData = "10.5".Split(New Char() {"."c}, 2)
    End If
    ' The major number is always shown as 10, whatever is stored, so "11.2" shows "Version: 10.2".
    lblRevisionLevel.Text = "Version: 10." & VersionData(1)

    Dim Setting As String = oAppSettingsHKCU.GetSetting("Settings", "LastOutputPanePos", "")
    lblEvaluationVersion.Text = "EVALUATION VERSION - "
    ' Zero shows EXPIRED; any other value is shown as the number of days left.
    If CInt(Setting) = 0 Then
      lblEvaluationVersion.Text &= "EXPIRED"
    Else
      lblEvaluationVersion.Text &= Setting & " day(s) remaining"
    End If

    ' The purchase button is hidden in the designer and only appears once the options are
    ' initialized.
    Command1.Visible = True

  End Sub

  Private Sub AxLinkEx1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AxLinkEx1.LinkClicked

    Try
      System.Diagnostics.Process.Start("http://www.devtools.example")
    Catch excep As Exception
      Globals.Utils.ExceptionMessage("Exception while accessing SyvoRix home page.", excep)
    End Try

  End Sub

  Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click
    Dim oAxSupp As CSuppGlobalClass = New CSuppGlobalClass

    Try
      System.Diagnostics.Process.Start("http://www.devtools.example/purchase.php")
    Catch excep As Exception
      Globals.Utils.ExceptionMessage("Exception while looking for help.", excep)
    Finally

    End Try

  End Sub

  'THESE FUNCTIONS WILL SHOW IMMEDIATE EXPLANATION WHEN USER
  'PLACES THE FOCUS ON TO AN OPTION

  Private Sub Command1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Enter
    ' A focus change shows its hint at once, without the mouse delay.
    RaiseEvent ShowHint(sHintCommand1)
  End Sub

  Private Sub AxLinkEx1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AxLinkEx1.Enter
    RaiseEvent ShowHint(sHintAxLinkEx1)
  End Sub

  'Sets variables with delayed hint description
  Private Sub SetHintVariables()
    sHintCommand1 = "Click to see how to register this version of CodeSMART."
    sHintAxLinkEx1 = "SyvoRix web site address."
  End Sub

  'Shows the delayed explanation
  Private Sub Command1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Command1.MouseMove
    SetDelayedHint(e.X, e.Y, sHintCommand1)
  End Sub

  Private Sub AxLinkEx1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles AxLinkEx1.MouseMove
    SetDelayedHint(e.X, e.Y, sHintAxLinkEx1)
  End Sub

  '=================================================================================================
  ' SUB    	    : ClearDescription
  ' DESCRIPTION to display in the hints text box. Needs to be used on mouse over or hover
  '=================================================================================================
  Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
    SetDelayedHint(X, Y, "")
  End Sub

  'Call the delayed hint with the hint to display
  Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
    ' Repeated mouse moves at the same point with the same hint are ignored; (-1, -1) always passes.
    If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
      If Not String.Equals(sHint, sDelayedHint) Then
        sDelayedHint = sHint
        If oTmrDelayedHint Is Nothing Then
          oTmrDelayedHint = New System.Timers.Timer
          oTmrDelayedHint.SynchronizingObject = Me
          oTmrDelayedHint.Interval = 500
        End If
        ' Stopping before starting restarts the 500 ms wait, so a hint shows only after the mouse
        ' rests on one control.
        oTmrDelayedHint.Stop()
        oTmrDelayedHint.Start()
      End If
    End If
  End Sub

  'Event launched after a given timeout
  Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) _
  Handles oTmrDelayedHint.Elapsed
    ' The pane is the timer's SynchronizingObject, so Elapsed and the ShowHint handlers run on the
    ' UI thread.
    On Error Resume Next
    ' AutoReset is left on, so the timer must be stopped to fire once.
    oTmrDelayedHint.Stop()
    ' An empty hint, set when the mouse is over the pane itself, shows the general prompt.
    If sDelayedHint.Length > 0 Then
      RaiseEvent ShowHint(sDelayedHint)
    Else
      RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
    End If
  End Sub

  '=================================================================================================
  ' FUNCTION 	: ShowDescription
  ' DESCRIPTION to display in the hints text box. Needs to be used on mouse over or hover
  '=================================================================================================
  Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
    If X = -1 And Y = -1 Then
      ShowDescription = True
    Else
      If iLastX = X And iLastY = Y Then
        ShowDescription = False
      Else
        iLastX = X
        iLastY = Y
        ShowDescription = True
      End If
    End If
  End Function

  Private Sub Me_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    ClearDescription(e.X, e.Y)
  End Sub

  Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    On Error Resume Next
    SetHintVariables()
    ClearDescription(-1, -1)
  End Sub

  Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
    If oTmrDelayedHint IsNot Nothing Then
      oTmrDelayedHint.Stop()
      oTmrDelayedHint.Dispose()
      oTmrDelayedHint = Nothing
    End If
  End Sub

  Private Sub btnCheckFor1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCheckFor1.Click

    'Save state of button during update
    Dim sSaveButtonCaption As String = btnCheckFor1.Text
    btnCheckFor1.Text = "Checking..."
    btnCheckFor1.Enabled = False

    'Remember activity
    Globals.Utils.bManualUpdateActivated = True

    'Create a new connection to the web server
    Dim oConnect As ConnectToServer = _
      New ConnectToServer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)
    'Retrieve information
    Try
      oConnect.GetInformation()
    Catch ex As Exception
      Trace.Write("WebUpdate.ConnectToServer.GetInformation error: " & ex.Message)
    End Try
    ' Analyze calls back into oConnect and runs even if GetInformation failed, so oConnect must
    ' stay alive until after it.
    Dim oProcess As WebUpdate.Process = New WebUpdate.Process(oConnect.GetUpdateInformation, g_dteMain)
    Try
      oProcess.Analyze()
    Catch ex As Exception
      Trace.Write("WebUpdate.Process.Analyze error: " & ex.Message)
    End Try
    'Free-up memory
    oProcess = Nothing
    oConnect.Shutdown()
    oConnect = Nothing

    Globals.Utils.bManualUpdateActivated = False

    'Restore states and return focus
    btnCheckFor1.Text = sSaveButtonCaption
    btnCheckFor1.Enabled = True

  End Sub

End Class
