Option Strict On
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Friend Class ctlPane_About_LD                                    '<---- OPTIONAL (DO NOT DELETE COMMENT)
  Inherits System.Windows.Forms.UserControl
  Public Event ShowHint(ByVal HintMsg As String)

  Public Sub New()
    MyBase.New()
    InitializeComponent()
  End Sub

  ''' <summary>
  ''' This overwrites the designer's placeholder texts with values read from the current user's
  ''' settings.
  ''' </summary>
  Public Sub InitOptions()
    Dim oSettings As New CyvaTor.CAppSettings
    Dim sResult As String
    Dim sRevisionLevel As String
    With oSettings
      .RootKey = CyvaTor.ESettingsRoot.HKEY_CURRENT_USER
      .MainBranch = "Software"
      .CompanyName = "SyvoRix"
      .AppName = "CodeSMART 2009 for VS.NET" '<---- YOUR ADDIN NAME HERE! (DO NOT DELETE COMMENT)
    End With

    sRevisionLevel = CStr(oSettings.GetSetting("WebUpdate", "CurrentVersion", "6.3"))
    ' A stored "5.6" is displayed as if it were "6.3".
    If sRevisionLevel = "5.6" Then
      sRevisionLevel = "6.3"
    End If

    ' Everything after the first two characters is the fix pack, so the stored value needs at
    ' least two characters. "6.3" shows "FixPack 3", "6.12" shows "FixPack 12", and "6.0" shows
    ' the initial release text.
    If sRevisionLevel.Substring(2) = "0" Then
      lblRevisionLevel.Text = "Revision level: Initial Release (RTM)"   '<--- YOUR MAJOR VERSION HERE!
    Else
      lblRevisionLevel.Text = "Revision level: FixPack " & sRevisionLevel.Substring(2)    '<--- YOUR MAJOR VERSION HERE!
    End If
    oSettings = Nothing

    sResult = CStr(g_oAppSettings_HKCU.GetSetting("Settings", "LastOutputPanePos", ""))
    lblEvaluationVersion.Text = "EVALUATION VERSION - "                     '<--- OPTIONAL (DO NOT DELETE COMMENT)
    'use the following block only in non-commercial addins
    If CInt(sResult) = 0 Then
      lblEvaluationVersion.Text &= "EXPIRED"
    Else
      lblEvaluationVersion.Text &= sResult & " day(s) remaining"
    End If
    '<--- END OPTIONAL (DO NOT DELETE COMMENT)

  End Sub 'InitOptions
  Private Sub AxLinkEx1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles AxLinkEx1.LinkClicked '<----- OPTIONAL (DO NOT DELETE COMMENT)
    Try
      Process.Start("http://www.syvorix.com")
    Catch ex As Exception
      SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while accessing SyvoRix home page.", ex)
    End Try
  End Sub 'AxLinkEx1_LinkClicked
  Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click '<---- OPTIONAL (DO NOT DELETE COMMENT)
    Dim oSupp As New CyvaTor.CSuppGlobal
    Try
      oSupp.InitHtmlHelp()
      oSupp.htmlhelp.ShowTopic("htm/Purchase_PricesLicensing.htm") '<---- YOUR HELP TOPIC HERE! (DO NOT DELETE COMMENT)
      Exit Sub

    Catch ex As Exception
      SyvoRix.CodeSMART2008_2K5.Globals.Utils.ExceptionMessage("Exception while looking for help.", ex)
      Exit Sub

    Finally
      oSupp = Nothing

    End Try
    'processing should never come this far
  End Sub 'Command1_Click

  Private Sub Command1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command1.Enter '<---- OPTIONAL (DO NOT DELETE COMMENT)
    RaiseEvent ShowHint(sHintCommand1)
  End Sub 'Command1_Enter
  Private Sub AxLinkEx1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles AxLinkEx1.Enter '<---- OPTIONAL (DO NOT DELETE COMMENT)
    RaiseEvent ShowHint(sHintAxLinkEx1)
  End Sub 'AxLinkEx1_Enter

  Private WithEvents oTmrDelayedHint As System.Timers.Timer
  Private sDelayedHint As String


  Private sHintCommand1 As String
#Region "  Hint Constants Initialization  "

  Private Sub SetHintVariables()

    sHintCommand1 = "Click to see how to register this version of CodeSMART."
    sHintAxLinkEx1 = "SyvoRix web site address."

  End Sub 'SetHintVariables()
#End Region
  Private sHintAxLinkEx1 As String

  Private Sub Command1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Command1.MouseMove '<---- OPTIONAL (DO NOT DELETE COMMENT)
    SetDelayedHint(e.X, e.Y, sHintCommand1)
  End Sub 'Command1_MouseMove
  Private Sub AxLinkEx1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AxLinkEx1.MouseMove '<---- OPTIONAL (DO NOT DELETE COMMENT)
    SetDelayedHint(e.X, e.Y, sHintAxLinkEx1)
  End Sub 'AxLinkEx1_MouseMove

  Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
    SetDelayedHint(X, Y, "")
  End Sub
  Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
    If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub 'only set hint if different
    ' The timer restarts only when the hint text changes. Moving within the same control keeps the
    ' pending countdown.
    If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
      sDelayedHint = sHint
      If oTmrDelayedHint Is Nothing Then
        oTmrDelayedHint = New System.Timers.Timer
        oTmrDelayedHint.SynchronizingObject = Me
        oTmrDelayedHint.Interval = 500
      End If
      ' Stopping and then starting resets the 500 ms countdown, so a hint appears only after the
      ' pointer rests.
      oTmrDelayedHint.Stop()
      oTmrDelayedHint.Start()

    End If

  End Sub 'SetDelayedHint
  ''' <summary>
  ''' The pane is this timer's SynchronizingObject, so this and the ShowHint handlers raised here
  ''' run on the UI thread.
  ''' </summary>
  Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
    On Error Resume Next
    oTmrDelayedHint.Stop()
    If sDelayedHint.Length > 0 Then
      RaiseEvent ShowHint(sDelayedHint)
    Else
      RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
    End If
  End Sub 'oTmrDelayedHintElapsed


  ''' <summary>
  ''' Static locals keep the last point between calls. Coordinates are relative to whichever control
  ''' raised the move, so equal X and Y on two controls count as no move.
  ''' </summary>
  Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
    Static lastX As Integer
    Static lastY As Integer
    If X = -1 And Y = -1 Then Return True 'always if not point given
    If lastX = X And lastY = Y Then Return False 'never if same point given
    lastX = X : lastY = Y : Return True
  End Function 'ShowDescription()

  Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
    ClearDescription(e.X, e.Y)
  End Sub 'Me_MouseMove

  Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    On Error Resume Next
    ' The hint strings must be set before any Enter or MouseMove handler reads them.
    SetHintVariables()
    ClearDescription(-1, -1)

  End Sub 'Me_Load

  Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
    If oTmrDelayedHint IsNot Nothing Then
      oTmrDelayedHint.Stop()
      oTmrDelayedHint.Dispose()
      oTmrDelayedHint = Nothing
    End If
  End Sub

  Private Sub btnCheckFor1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckFor1.Click
    ' The saved caption is restored afterwards, keeping its & access key.
    Dim sOldText As String = btnCheckFor1.Text
    btnCheckFor1.Text = "Checking..."
    btnCheckFor1.Enabled = False
    SyvoRix.CodeSMART2008_2K5.Globals.Utils.bManualUpdateActivated = True


    Dim oConnectToServer As New SyvoRix.CodeSMART2008_2K5.WebUpdate.ConnectToServer(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM)
    ' Failures in GetInformation and Analyze are swallowed, so the flag and button state below are
    ' still restored after them.
    Try
      oConnectToServer.GetInformation()
    Catch ex As Exception
    End Try
    Dim oProcess As New SyvoRix.CodeSMART2008_2K5.WebUpdate.Process(oConnectToServer.GetUpdateInformation, g_dteMain)
    Try
      oProcess.Analyze()
    Catch ex As Exception
    End Try
    oProcess = Nothing
    oConnectToServer.Shutdown()
    oConnectToServer = Nothing

    SyvoRix.CodeSMART2008_2K5.Globals.Utils.bManualUpdateActivated = False

    btnCheckFor1.Text = sOldText
    btnCheckFor1.Enabled = True
  End Sub
End Class 'ctlPane_About_LD <---- OPTIONAL (DO NOT DELETE COMMENT)
