' Options pane with one checkbox per tool window, which records whether that window is restored at
' startup. InitOptions fills the list and sets each box from a per-user setting under S_REG_KEY.
' SaveOptions writes each box back as 1 or 0. Hints reach the options form through ShowHint:
' focusing the list sends one at once, while mouse movement goes through SetDelayedHint, whose 500
' ms timer holds a new hint back until it fires. Load must run SetHintVariables before any mouse
' hint, since the hint text starts unset.
#Region "Option Strict "
Option Strict On
#End Region

#Region "Option Explicit "
Option Explicit On
#End Region

Imports VB = Microsoft.VisualBasic
Imports SyvoRix.CodeSMART2008_2K5.Utility
Imports SyvoRix.CodeSMART2008_2K5.Standards

Friend Class ctlPane_Interface_ToolWindowRestore

  ' ----------------------------------------------------
  ' Event to send status bar messages to the options form
  ' ----------------------------------------------------
  Public Event ShowHint(ByVal HintMsg As String)

  Public Sub InitOptions()

    Dim lCtr As Byte
    Dim sToolWindowNames() As String

    ' The order here fixes the indices used below: item 0 is "Code Explorer" and item 13 is "XML
    ' Comments Preview Window". Inserting a name shifts every later index.
    sToolWindowNames = {"Code Explorer", _
                        "Code Flow Explorer", _
                        "Designer Explorer", _
                        "Code Analyzer", _
                        "Code Library Explorer", _
                        "Designer Analyzer", _
                        "Find & Replace 1", _
                        "Find & Replace 2", _
                        "Find References", _
                        "Find Bookmarks", _
                        "Code Commenting Analyzer", _
                        "Strings Review", _
                        "Spelling Checker", _
                        "XML Comments Preview Window"}

    ' AddRange appends, so a second call would add all fourteen names again while the indices
    ' below still address the first copies.
    Me.clbCheckedListBox1.Items.AddRange(sToolWindowNames)

    Me.clbCheckedListBox1.CheckOnClick = True

    lCtr = 0
    With Me.clbCheckedListBox1
      ' Only Code Explorer and Designer Explorer pass 1 as the third argument; the other twelve
      ' pass 0.
      .SetItemChecked(lCtr, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CodeExplorer", 1)))

      .SetItemChecked(lCtr + 1, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CodeFlowExplorer", 0)))

      .SetItemChecked(lCtr + 2, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "DesignerExplorer", 1)))

      .SetItemChecked(lCtr + 3, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CodeAnalyzer", 0)))

      .SetItemChecked(lCtr + 4, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CodeLibraryExplorer", 0)))

      .SetItemChecked(lCtr + 5, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "DesignerAnalyzer", 0)))

      .SetItemChecked(lCtr + 6, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Find&Replace1", 0)))

      .SetItemChecked(lCtr + 7, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Find&Replace2", 0)))

      .SetItemChecked(lCtr + 8, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "FindReferences", 0)))

      .SetItemChecked(lCtr + 9, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "FindBookmarks", 0)))

      ' Setting names do not always follow the display text: item 10, "Code Commenting Analyzer",
      ' uses "XMLAnalyzer", and item 11, "Strings Review", uses "ReviewString".
      .SetItemChecked(lCtr + 10, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "XMLAnalyzer", 0)))

      .SetItemChecked(lCtr + 11, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ReviewString", 0)))

      .SetItemChecked(lCtr + 12, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "SpellingChecker", 0)))

      .SetItemChecked(lCtr + 13, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "XMLPreview", 0)))

    End With

  End Sub

  Public Sub SaveOptions()

    With g_oAppSettings_HKCU
      ' Saving matches items by display text, not by index, so each string here must equal its
      ' entry in the InitOptions array exactly, or that setting always saves 0.
      .SaveSetting(S_REG_KEY, "CodeExplorer", VB.IIf(Me.clbCheckedListBox1.CheckedItems.Contains("Code Explorer"), 1, 0))

      .SaveSetting(S_REG_KEY, "CodeFlowExplorer", VB.IIf(Me.clbCheckedListBox1.CheckedItems.Contains("Code Flow Explorer"), 1, 0))

      .SaveSetting(S_REG_KEY, "DesignerExplorer", VB.IIf(Me.clbCheckedListBox1.CheckedItems.Contains("Designer Explorer"), 1, 0))

      .SaveSetting(S_REG_KEY, "CodeAnalyzer", VB.IIf(Me.clbCheckedListBox1.CheckedItems.Contains("Code Analyzer"), 1, 0))

      .SaveSetting(S_REG_KEY, "CodeLibraryExplorer", VB.IIf(Me.clbCheckedListBox1.CheckedItems.Contains("Code Library Explorer"), 1, 0))

      .SaveSetting(S_REG_KEY, "DesignerAnalyzer", VB.IIf(Me.clbCheckedListBox1.CheckedItems.Contains("Designer Analyzer"), 1, 0))

      .SaveSetting(S_REG_KEY, "Find&Replace1", VB.IIf(Me.clbCheckedListBox1.CheckedItems.Contains("Find & Replace 1"), 1, 0))

      .SaveSetting(S_REG_KEY, "Find&Replace2", VB.IIf(Me.clbCheckedListBox1.CheckedItems.Contains("Find & Replace 2"), 1, 0))

      .SaveSetting(S_REG_KEY, "FindReferences", VB.IIf(Me.clbCheckedListBox1.CheckedItems.Contains("Find References"), 1, 0))

      .SaveSetting(S_REG_KEY, "FindBookmarks", VB.IIf(Me.clbCheckedListBox1.CheckedItems.Contains("Find Bookmarks"), 1, 0))

      .SaveSetting(S_REG_KEY, "XMLAnalyzer", VB.IIf(Me.clbCheckedListBox1.CheckedItems.Contains("Code Commenting Analyzer"), 1, 0))

      .SaveSetting(S_REG_KEY, "ReviewString", VB.IIf(Me.clbCheckedListBox1.CheckedItems.Contains("Strings Review"), 1, 0))

      .SaveSetting(S_REG_KEY, "SpellingChecker", VB.IIf(Me.clbCheckedListBox1.CheckedItems.Contains("Spelling Checker"), 1, 0))

      .SaveSetting(S_REG_KEY, "XMLPreview", VB.IIf(Me.clbCheckedListBox1.CheckedItems.Contains("XML Comments Preview Window"), 1, 0))

    End With

  End Sub

  ''' <summary>
  ''' Focus bypasses the delay timer and shows the list's hint immediately.
  ''' </summary>
  Private Sub clbCheckedListBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles clbCheckedListBox1.Enter

    ' ----------------------------------------------------
    ' Send Hint to Options form
    ' ----------------------------------------------------
    RaiseEvent ShowHint(sHintclbCheckedListBox1)

  End Sub

  ' ----------------------------------------------------
  ' API and Variable Declarations
  ' ----------------------------------------------------
    Const S_REG_KEY As String = "Settings\ToolWindowsRestore"

    ''' <summary>
    ''' Created on the first SetDelayedHint call and reused after that.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String

    Private sHintclbCheckedListBox1 As String

    ''' <summary>
    ''' Last pointer position, used by ShowDescription to drop repeated MouseMove events at the same
    ''' point.
    ''' </summary>
    Private lngLastMouseX As Integer
    Private lngLastMouseY As Integer

  Private Sub SetHintVariables()

    sHintclbCheckedListBox1 = "Use this list to specify which CodeSMART toolwindows should be restored (in terms of visibility) at startup."

  End Sub

  Private Sub clbCheckedListBox1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles clbCheckedListBox1.MouseMove
    
    SetDelayedHint(e.X, e.Y, sHintclbCheckedListBox1)

  End Sub

  ''' <summary>
  ''' Passing no hint leaves it empty, so when the timer fires, the generic prompt is shown.
  ''' </summary>
  Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)

    Me.SetDelayedHint(X, Y)

  End Sub
  Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

    ' Repeated mouse events at an unchanged position, with an unchanged hint, are ignored. (-1, -1)
    ' always passes.
    If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

    ' The Is Nothing test is needed because VB compares Nothing as equal to "", so the first call
    ' from Load with an empty hint would otherwise never start the timer.
    If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then

      sDelayedHint = sHint

      If oTmrDelayedHint Is Nothing Then
        ' The SynchronizingObject is the pane, so Elapsed fires on the UI thread and ShowHint
        ' handlers run there too.
        oTmrDelayedHint = New System.Timers.Timer
        oTmrDelayedHint.Interval = 500
        oTmrDelayedHint.SynchronizingObject = Me
      End If

      ' Stop then Start restarts the countdown. It happens only when the hint text changes: moving
      ' from the pane onto the list restarts it, but moving within the list does not.
      oTmrDelayedHint.Stop()
      oTmrDelayedHint.Start()

    End If

  End Sub

  Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

    On Error Resume Next

    ' Stopping here makes each start fire at most once.
    oTmrDelayedHint.Stop()

    ' An empty hint comes from ClearDescription and is replaced by the generic prompt.
    If sDelayedHint.Length > 0 Then
      RaiseEvent ShowHint(sDelayedHint)
    Else
      RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
    End If

  End Sub

  Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

    ' (-1, -1) returns True without recording a position, so lngLastMouseX and lngLastMouseY keep
    ' the last real point.
    If X = -1 And Y = -1 Then
      Return True
    Else
      ' Example: two moves both at (10, 20): the first records the point and returns True, the
      ' second returns False.
      If X = lngLastMouseX And Y = lngLastMouseY Then
        Return False
      Else
        lngLastMouseX = X
        lngLastMouseY = Y
        Return True
      End If
    End If

  End Function

  ''' <summary>
  ''' Pointer moves over the pane outside the list clear the hint, so the generic prompt appears
  ''' after the delay.
  ''' </summary>
  Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

    Me.ClearDescription(e.X, e.Y)

  End Sub


  Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    On Error Resume Next

    ' Sets the hint text before any hint can be scheduled, then queues the generic prompt.
    SetHintVariables()
    ClearDescription(-1, -1)

  End Sub  

End Class
