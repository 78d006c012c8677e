' Options pane for XML comment settings that reads four checkbox states from per-user settings,
' writes them back as 1 or 0, and opens a template customization dialog. It also raises ShowHint
' with explanatory text for whichever setting has focus or is under the mouse pointer. Focus shows
' a hint at once, while mouse movement goes through SetDelayedHint, which restarts a 500 ms timer
' so that only the last requested hint appears. Load must fill the hint strings before the first
' hint is scheduled.
Imports SyvoRix.CodeSMART2008_2K5.Globals

Friend Class ctlPane_CommentingTools_XMLComments

  Public Event ShowHint(ByVal HintMsg As String)
  Private Const S_REG_KEY As String = "XML Comments"

  Public Sub InitOptions()

    With g_oAppSettings_HKCU
      ' The stored value is converted to Boolean on assignment, so any nonzero value checks the
      ' box.
      chkEnableVB.Checked = .GetSetting(S_REG_KEY, "EnableTemplatesSupportVB", 1)
      chkGenerateOnBuild.Checked = .GetSetting(S_REG_KEY, "GenerateOnBuildVB", 1)
      chkDocumentEventHandler.Checked = .GetSetting(S_REG_KEY, "DocumentEventHandlers", 0)
      chkEnableCSharp.Checked = .GetSetting(S_REG_KEY, "EnableTemplatesSupportCSharp", 1)
    End With

  End Sub

  Public Sub SaveOptions()

    With g_oAppSettings_HKCU
      ' Writes 1 or 0, the same numeric form that InitOptions converts back to a checkbox state.
      .SaveSetting(S_REG_KEY, "EnableTemplatesSupportVB", IIf(chkEnableVB.Checked, 1, 0))
      .SaveSetting(S_REG_KEY, "GenerateOnBuildVB", IIf(chkGenerateOnBuild.Checked, 1, 0))
      .SaveSetting(S_REG_KEY, "DocumentEventHandlers", IIf(chkDocumentEventHandler.Checked, 1, 0))
      .SaveSetting(S_REG_KEY, "EnableTemplatesSupportCSharp", IIf(chkEnableCSharp.Checked, 1, 0))
    End With

  End Sub

  Private Sub btnWLCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWLCommand.Click

    ' A new dialog object is created on each click; any failure in Init or CustomizeTemplates is
    ' reported to the user and not rethrown.
    With New AxCsXmlCommentsNet2K5.CXMLComments
      Try
        .Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, GlobalTypes.g_oDbServer.gDbCode, GlobalTypes.g_oDbServer.gDbTeam, Nothing)
        .CustomizeTemplates()
      Catch ex As Exception
        Utils.ExceptionMessage("Exception while opening the Customize XML Comments dialog.", ex)
      End Try
    End With

  End Sub

  Private Sub chkEnableVB_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableVB.Enter
    ' Enter fires when the control gains focus, so this hint is raised immediately and bypasses
    ' the delay timer.
    RaiseEvent ShowHint(sHintchkEnableVB)
  End Sub

  Private Sub chkGenerateOnBuild_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGenerateOnBuild.Enter
    RaiseEvent ShowHint(sHintchkGenerateOnBuild)
  End Sub

  Private Sub chkEnableCSharp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableCSharp.Enter
    RaiseEvent ShowHint(sHintchkEnableCSharp)
  End Sub

  Private Sub chkDocumentEventHandler_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDocumentEventHandler.Enter
    RaiseEvent ShowHint(sHintchkDocumentEventHandler)
  End Sub

  Private Sub btnWLCommand_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnWLCommand.Enter
    RaiseEvent ShowHint(sHintbtnWLCommand)
  End Sub

  ''' <summary>
  ''' Created on first use in SetDelayedHint; sDelayedHint holds the hint last scheduled and stays
  ''' Nothing until the first call.
  ''' </summary>
  Private WithEvents oTmrDelayedHint As Timers.Timer
  Private sDelayedHint As String

  ' CodeSMART Tooltips String Declarations
  Private sHintchkEnableVB As String
  Private sHintchkGenerateOnBuild As String
  Private sHintchkEnableCSharp As String
  Private sHintchkDocumentEventHandler As String
  Private sHintbtnWLCommand As String

  ' CodeSMART subroutine to set the values of the Hints String Declarations
  Private Sub SetHintVariables()
    ' These texts are assigned during Load; until then the Enter handlers would raise Nothing.
    sHintchkEnableVB = _
     "Check this option to enable insertion of XML comments in Visual Basic code when typing a triple-apostrophe (''') above method definitions."
    sHintchkGenerateOnBuild = _
     "Check this option to generate the XML output file on project build (VB.NET only). The output file name must be previously set in the 'Properties' window."
    sHintchkEnableCSharp = _
     "Check this option to use the CodeSMART customizable XML comments when documenting C# code by typing a triple-slash (///)."
    sHintchkDocumentEventHandler = _
     "Check this option to apply XML comments to Visual Basic event implementor methods."
    sHintbtnWLCommand = "Click to open the 'XML Comment Templates Manager'."

  End Sub

  ' CodeSMART Mouse Move events - Sets a delayed hint
  Private Sub chkEnableVB_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableVB.MouseMove
    ' Coordinates are relative to the control that raised the event, so equal X and Y on different
    ' controls look unmoved to ShowDescription.
    SetDelayedHint(e.X, e.Y, sHintchkEnableVB)
  End Sub
  Private Sub chkGenerateOnBuild_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGenerateOnBuild.MouseMove
    SetDelayedHint(e.X, e.Y, sHintchkGenerateOnBuild)
  End Sub
  Private Sub chkEnableCSharp_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableCSharp.MouseMove
    SetDelayedHint(e.X, e.Y, sHintchkEnableCSharp)
  End Sub
  Private Sub chkDocumentEventHandler_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkDocumentEventHandler.MouseMove
    SetDelayedHint(e.X, e.Y, sHintchkDocumentEventHandler)
  End Sub
  Private Sub btnWLCommand_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnWLCommand.MouseMove
    SetDelayedHint(e.X, e.Y, sHintbtnWLCommand)
  End Sub

  ' CodeSMART method to clear the current description
  Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
    ' An empty hint makes the timer show the general prompt instead of a setting's text.
    SetDelayedHint(X, Y, "")
  End Sub

  ' CodeSMART method to set a Hint - Hint is delayed for 500 msecs to avoid flicker
  Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
    ' Nothing happens unless the pointer has moved since the last call or the hint changed.
    If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Return
    ' Trace: Load calls this with (-1,-1); sDelayedHint is Nothing, so it becomes "" and the timer
    ' starts. A move to (5,5) over chkEnableVB changes the hint and restarts the countdown.
    ' Further moves over the same box pass the first check but fail this one, so the countdown is
    ' not restarted.
    If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
      sDelayedHint = sHint
      If oTmrDelayedHint Is Nothing Then
        oTmrDelayedHint = New Timers.Timer
        oTmrDelayedHint.Interval = 500
        ' Makes Elapsed run on the control's UI thread, so ShowHint handlers can update other
        ' controls.
        oTmrDelayedHint.SynchronizingObject = Me
      End If

      ' Stopping before starting restarts the full 500 ms, so rapid changes show only the final
      ' hint.
      oTmrDelayedHint.Stop()
      oTmrDelayedHint.Start()
    End If
  End Sub

  Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
    On Error Resume Next
    ' Stopped here so each scheduled hint is raised once rather than every 500 ms.
    oTmrDelayedHint.Stop()
    If sDelayedHint.Length > 0 Then
      RaiseEvent ShowHint(sDelayedHint)
    Else
      RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
    End If

  End Sub

  Dim iX As Int32
  Dim iY As Int32

  Private Function ShowDescription(Optional ByVal X As Int32 = -1, Optional ByVal Y As Int32 = -1) As Boolean
    ' The (-1,-1) pair forces True without recording a position.
    If X = -1 And Y = -1 Then Return True
    ' iX and iY start at 0, so a first call at (0,0) counts as unmoved.
    If iX = X And iY = Y Then
      Return False
    Else
      iX = X
      iY = Y
      Return True
    End If
  End Function

  ' CodeSMART MouseMove event for the whole form
  Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    ' Moving over the pane background schedules the general prompt.
    ClearDescription(e.X, e.Y)
  End Sub

  ' CodeSMART Form Load subroutine
  Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    On Error Resume Next
    ' Hint strings must exist before the initial clear starts the timer.
    SetHintVariables()
    ClearDescription(-1, -1)
  End Sub

  Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
    ' Stopping and disposing the timer keeps Elapsed from firing against a disposed control.
    If oTmrDelayedHint IsNot Nothing Then
      oTmrDelayedHint.Stop()
      oTmrDelayedHint.Dispose()
      oTmrDelayedHint = Nothing
    End If
  End Sub

End Class
