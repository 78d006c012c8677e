' Options pane for Solution Explorer behaviour: it loads check box and radio button states from
' the per-user settings store under one section, writes them back, and raises AutoSyncChanged when
' the autosync choice differs from the loaded one. Hints reach the host through ShowHint in two
' ways. Focus (Enter) raises the hint at once. Mouse movement goes through SetDelayedHint, which
' drops repeated positions and restarts a 500 ms timer whose Elapsed handler raises the pending
' hint or a default prompt. Hint texts are filled on Load, so hints raised before then carry no
' text.
Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports SolvaRen
Imports SyvoRix.CodeSMART2008_2K3.Standards
Imports SyvoRix.CodeSMART2008_2K3.Globals
Imports SyvoRix.Utility
Imports System.ComponentModel

Partial Friend Class ctlPane_SolutionExplorer_Behavior

  Inherits System.Windows.Forms.UserControl

#Region " Constants "

  ''' <summary>
  ''' Settings section shared by every read in GetCheckBoxData and every write in SetCheckBoxData.
  ''' </summary>
  Private Const S_REG_KEY As String = "Solution Explorer"

#End Region
#Region " Windows Form Designer generated code "

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

#End Region
#Region " Properties "


#End Region
#Region " Variable Definitions "

  ''' <summary>
  ''' Raised only by SaveOptions, and only when the saved autosync value differs from the one
  ''' captured in InitOptions.
  ''' </summary>
  Public Event AutoSyncChanged()

  Private bPreventReentrance_chkShowVarsEtc As Boolean
  ''' <summary>
  ''' Holds the autosync value as loaded by InitOptions, not a changed flag; SaveOptions compares
  ''' against it.
  ''' </summary>
  Private bAutosyncSettingWasChanged As Boolean
  ''' <summary>
  ''' Hint waiting for the delay timer; stays Nothing until the first SetDelayedHint call.
  ''' </summary>
  Private sDelayedHint As String
  Private sHintchkEmphasize As String
  Private sHintradBoldPublic As String
  Private sHintradUseDistinct As String
  Private sHintchkDoubleClick As String
  Private sHintchkIncludeComments As String
  Private sHintchkAutosyncPI As String
  Private sHintchkAssumeMethod As String

#End Region
#Region " Procedures "

  ''' <summary>
  ''' Missing settings fall back to the given defaults; the emphasis radios are enabled only while
  ''' the emphasize box is checked, matching chkEmphasizePublic_Click.
  ''' </summary>
  Public Sub InitOptions()

    With g_oAppSettings_HKCU
      Me.chkAssumeMethod.Checked = GetCheckBoxData("EventImplHeuristic", CheckState.Checked)
      Me.chkEmphasizePublic.Checked = Me.GetCheckBoxData("Emphasize", CheckState.Checked)
      Me.radBoldPublic.Checked = GetCheckBoxData("BoldPublic", CheckState.Unchecked)
      ' Only BoldPublic is stored, so the distinct-glyph radio is derived as its inverse.
      Me.radUseDistinct.Checked = Not Me.radBoldPublic.Checked
      Me.radBoldPublic.Enabled = Me.chkEmphasizePublic.Checked
      Me.radUseDistinct.Enabled = Me.chkEmphasizePublic.Checked
      g_bBoldMembers = Me.radBoldPublic.Checked
      Me.chkIncludeComments.Checked = GetCheckBoxData("IncludeComments", CheckState.Checked)
      Me.chkDoubleClick.Checked = GetCheckBoxData("OpenCodeWindow", CheckState.Unchecked)
      Me.chkRefreshOnSave.Checked = GetCheckBoxData("RefreshOnSave", CheckState.Unchecked)
      Me.chkAutosyncCurrent.Checked = GetCheckBoxData("AutosyncPI", CheckState.Checked)
      ' Snapshot for the comparison in SaveOptions.
      Me.bAutosyncSettingWasChanged = Me.chkAutosyncCurrent.Checked

    End With    ' g_oAppSettings_HKCU

  End Sub

  Public Sub SaveOptions()

    With g_oAppSettings_HKCU

      SetCheckBoxData("EventImplHeuristic", Me.chkAssumeMethod.Checked)
      SetCheckBoxData("BoldPublic", Me.radBoldPublic.Checked)
      SetCheckBoxData("Emphasize", Me.chkEmphasizePublic.Checked)
      SetCheckBoxData("IncludeComments", Me.chkIncludeComments.Checked)
      SetCheckBoxData("OpenCodeWindow", Me.chkDoubleClick.Checked)
      SetCheckBoxData("RefreshOnSave", Me.chkRefreshOnSave.Checked)
      SetCheckBoxData("AutosyncPI", Me.chkAutosyncCurrent.Checked)
      ' Example: loaded as True, user unchecks, Save writes 0 and False differs from True, so the
      ' event fires; toggling back before saving raises nothing.
      If bAutosyncSettingWasChanged <> Me.chkAutosyncCurrent.Checked Then
        RaiseEvent AutoSyncChanged()
      End If

    End With    ' g_oAppSettings_HKCU

  End Sub

  ''' <summary>
  ''' The default is passed to the store as an integer, Checked as 1 and Unchecked as 0; CBool then
  ''' turns any nonzero stored value into Checked.
  ''' </summary>
  Private Function GetCheckBoxData( _
  ByVal RegKey As String, _
  Optional ByVal vDefault As CheckState = CheckState.Unchecked) _
  As CheckState

    ' Return vbChecked if the passed registry key evaluates to True.
    ' Return vbUnchecked if the passed registry keyconstant evaluates to False.

    On Error Resume Next                                   ' Ignore errors.

    Dim CS As CheckState

    CS = CheckState.Checked
    ' Example: a stored 0 gives CBool(0) = False and so Unchecked; a missing value with a Checked
    ' default gives 1 and so Checked.
    If CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, RegKey, CInt(vDefault))) Then
      GetCheckBoxData = CS
    Else
      GetCheckBoxData = CheckState.Unchecked
    End If

  End Function

  ''' <summary>
  ''' Stores 1 or 0, the integer form GetCheckBoxData reads back through CBool.
  ''' </summary>
  Private Sub SetCheckBoxData( _
  ByVal RegKey As String, _
  ByVal Value As Boolean)

    Const vbChecked As Boolean = True
    On Error Resume Next                                   ' Ignore errors.

    If Value = vbChecked Then
      g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, RegKey, 1)
    Else
      g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, RegKey, 0)
    End If

  End Sub

  ''' <summary>
  ''' Mirrors the radio into g_bBoldMembers, the same assignment InitOptions makes at load.
  ''' </summary>
  Private Sub radBoldPublic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    g_bBoldMembers = Me.radBoldPublic.Checked
  End Sub

  ''' <summary>
  ''' Keyboard focus shows the hint immediately, bypassing the delay timer.
  ''' </summary>
  Private Sub chkDoubleClick_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDoubleClick.Enter
    RaiseEvent ShowHint(Me.sHintchkDoubleClick)
  End Sub

#End Region
#Region " Help Feature "

#Region "   Variables "
  ''' <summary>
  ''' Carries the hint text for the host to display.
  ''' </summary>
  Public Event ShowHint(ByVal HintMsg As String)

#End Region   ' Variables

  Private Sub chkIncludeComments_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIncludeComments.Enter
    RaiseEvent ShowHint(Me.sHintchkIncludeComments)
  End Sub

  ''' <summary>
  ''' Run from Me_Load; until then every hint field is Nothing.
  ''' </summary>
  Private Sub SetHintVariables()

#Region "   Qualifiers "

    Me.sHintchkAssumeMethod = "The standard event implementor definition pattern presumes that the first method's parameter is " & _
                  "'object' and the second is of the 'System.Args' type or derived from it."
    Me.sHintradBoldPublic = "With this option checked, public code element nodes will be displayed in the Code Explorer tree with " & _
                  "bold font."
    Me.sHintchkEmphasize = "Check this option if you want to emphasize the public/friend code elements."
    Me.sHintradUseDistinct = "Select this option in order to use different glyphs for public and friend code element nodes."
    Me.sHintchkDoubleClick = "Check this option to always open the project item's code instead of its designer when double-clicking " & _
                  "on the corresponding tree node."
    Me.sHintchkIncludeComments = "Check this option if you want CodeSMART" & _
                   " to consider commented lines placed above members " & _
                   "as part of these members."
    Me.sHintchkAutosyncPI = "Check this to make the Code Explorer always select the project item node corresponding to the current code/designer window."

#End Region   ' Qualifiers

  End Sub

  Private Sub chkDoubleClick_MouseMove( _
  ByVal sender As Object, _
  ByVal e As System.Windows.Forms.MouseEventArgs) _
  Handles chkDoubleClick.MouseMove

    Me.SetDelayedHint(e.X, e.Y, Me.sHintchkDoubleClick)
  End Sub

  Private Sub chkIncludeComments_MouseMove( _
  ByVal sender As Object, _
  ByVal e As System.Windows.Forms.MouseEventArgs) _
  Handles chkIncludeComments.MouseMove

    Me.SetDelayedHint(e.X, e.Y, Me.sHintchkIncludeComments)
  End Sub

  Private Sub chkAutosyncCurrent_MouseMove( _
  ByVal sender As Object, _
  ByVal e As System.Windows.Forms.MouseEventArgs) _
  Handles chkAutosyncCurrent.MouseMove

    Me.SetDelayedHint(e.X, e.Y, Me.sHintchkAutosyncPI)
  End Sub

  ''' <summary>
  ''' Passing an empty hint makes the timer show the default prompt; (-1, -1) skips the position
  ''' filter.
  ''' </summary>
  Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
    Me.SetDelayedHint(X, Y, "")
  End Sub

  ''' <summary>
  ''' Called from every MouseMove handler; the hint appears only after the pointer rests for one
  ''' timer interval with the same hint.
  ''' </summary>
  Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

    ' MouseMove fires for every pixel, so repeated positions with an unchanged hint are filtered
    ' out first.
    If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub              ' Mouse did not move to new cell or hint.

    ' The Is Nothing test is needed because VB string comparison treats Nothing as equal to "". On
    ' Load, ClearDescription(-1, -1) passes "" while sDelayedHint is Nothing, so "" <> Nothing is
    ' False and only this test starts the first timer.
    If sHint <> Me.sDelayedHint OrElse Me.sDelayedHint Is Nothing Then  ' If this hint different from the last one, 
      ' then restart the timer.
      Me.sDelayedHint = sHint
      ' Timer is created lazily. SynchronizingObject = Me runs Elapsed on the control's thread, so
      ' ShowHint is raised on the UI thread.
      If Me.oTmrDelayedHint Is Nothing Then
        Me.oTmrDelayedHint = New System.Timers.Timer
        Me.oTmrDelayedHint.SynchronizingObject = Me
        Me.oTmrDelayedHint.Interval = 500
      End If
      ' Stop then Start restarts the 500 ms countdown rather than letting an earlier one finish.
      Me.oTmrDelayedHint.Stop()
      Me.oTmrDelayedHint.Start()
    End If
  End Sub

  Private Sub oTmrDelayedHint_Elapsed( _
  ByVal sender As Object, _
  ByVal e As System.Timers.ElapsedEventArgs) _
  Handles oTmrDelayedHint.Elapsed

    On Error Resume Next
    ' Stopping here makes the hint fire once per restart instead of every interval.
    Me.oTmrDelayedHint.Stop()
    ' An empty pending hint, as set by ClearDescription, shows the general prompt.
    If Me.sDelayedHint.Length > 0 Then
      RaiseEvent ShowHint(Me.sDelayedHint)
    Else
      RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")

    End If
  End Sub

  ''' <summary>
  ''' Declared WithEvents so the Handles clause on oTmrDelayedHint_Elapsed binds to whichever timer
  ''' SetDelayedHint assigns.
  ''' </summary>
  Private WithEvents oTmrDelayedHint As System.Timers.Timer

  ''' <summary>
  ''' Stored coordinates are shared by every control, and each control reports them relative to
  ''' itself. The same X, Y over two controls therefore counts as unmoved, and only the hint
  ''' comparison in SetDelayedHint lets the new hint through.
  ''' </summary>
  Private Function ShowDescription( _
  Optional ByVal X As Integer = -1, _
  Optional ByVal Y As Integer = -1) _
  As Boolean

    ' Prevent recurrent shows if the mouse keeps hanging over the same cell.
    ' The MouseMove event happens for every pixel the cursor moves.

    Static iLastCol As Integer
    Static iLastRow As Integer

    ' The (-1, -1) sentinel always passes and leaves the stored position untouched.
    If X = -1 And Y = -1 Then
      ShowDescription = True
    ElseIf iLastCol = X And iLastRow = Y Then
      Return False
    Else
      iLastCol = X
      iLastRow = Y
      ShowDescription = True
    End If

  End Function

  ''' <summary>
  ''' Moving over the pane's background, outside any setting, schedules the default prompt.
  ''' </summary>
  Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    Me.ClearDescription(e.X, e.Y)
  End Sub

  ''' <summary>
  ''' Stops and releases the lazily created timer so it cannot raise Elapsed on a disposed control.
  ''' </summary>
  Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
    If oTmrDelayedHint IsNot Nothing Then
      oTmrDelayedHint.Stop()
      oTmrDelayedHint.Dispose()
      oTmrDelayedHint = Nothing
    End If
  End Sub

  Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    On Error Resume Next                                   ' Ignore errors.
    ' Hints must be set before any handler raises them; the clear then schedules the default
    ' prompt after the first delay.
    Me.SetHintVariables()
    Me.ClearDescription(-1, -1)
  End Sub

  Private Sub chkAutosyncCurrent_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutosyncCurrent.Enter
    RaiseEvent ShowHint(Me.sHintchkAutosyncPI)
  End Sub

  ''' <summary>
  ''' Applies the same enable rule as InitOptions each time the box is clicked.
  ''' </summary>
  Private Sub chkEmphasizePublic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEmphasizePublic.Click
    Me.radBoldPublic.Enabled = Me.chkEmphasizePublic.Checked
    Me.radUseDistinct.Enabled = Me.chkEmphasizePublic.Checked
  End Sub

  Private Sub chkEmphasizePublic_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEmphasizePublic.Enter
    RaiseEvent ShowHint(Me.sHintchkEmphasize)
  End Sub

  Private Sub chkEmphasizePublic_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEmphasizePublic.MouseMove
    Me.SetDelayedHint(e.X, e.Y, Me.sHintchkEmphasize)
  End Sub

  Private Sub radUseDistinct_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radUseDistinct.Enter
    RaiseEvent ShowHint(Me.sHintradUseDistinct)
  End Sub

  Private Sub radUseDistinct_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radUseDistinct.MouseMove
    Me.SetDelayedHint(e.X, e.Y, Me.sHintradUseDistinct)
  End Sub

  Private Sub radBoldPublic_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles radBoldPublic.Enter
    RaiseEvent ShowHint(Me.sHintradBoldPublic)
  End Sub

  Private Sub radBoldPublic_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radBoldPublic.MouseMove
    Me.SetDelayedHint(e.X, e.Y, Me.sHintradBoldPublic)
  End Sub

  ''' <summary>
  ''' Like the other setting controls, this uses the delayed path on hover and the immediate path on
  ''' focus.
  ''' </summary>
  Private Sub chkAssumeMethod_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkAssumeMethod.MouseMove
    Me.SetDelayedHint(e.X, e.Y, Me.sHintchkAssumeMethod)
  End Sub

  Private Sub chkAssumeMethod_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAssumeMethod.Enter
    RaiseEvent ShowHint(Me.sHintchkAssumeMethod)
  End Sub

#End Region   ' Help Feature

End Class
