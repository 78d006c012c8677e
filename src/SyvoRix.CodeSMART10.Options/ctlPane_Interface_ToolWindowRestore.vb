' Builds an options pane that shows thirteen tool windows in a checked list and stores whether
' each is checked as 1 or 0 under one settings key through g_oAppSettings_HKCU. InitOptions fills
' the list and reads the stored values, and SaveOptions writes them back. Hint text reaches the
' host through the ShowHint event. Entering the list raises it at once. Mouse movement sends it
' through SetDelayedHint, which restarts a 500 ms timer whenever the wanted hint text changes, and
' the timer raises the event when it fires.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices.Marshal


Friend Class ctlPane_Interface_ToolWindowRestore

   ''' <summary>
   ''' Raised with the text to display, either at once on Enter or from the delayed-hint timer.
   ''' </summary>
   Public Event ShowHint(ByVal HintMsg As String)

   Private Const S_REG_KEY As String = "Settings\ToolWindowsRestore"
   ''' <summary>
   ''' Created on first use in SetDelayedHint, so it stays Nothing until some hint has been
   ''' scheduled.
   ''' </summary>
   Private WithEvents oTmrDelayedHint As System.Timers.Timer
   ''' <summary>
   ''' The hint shown when the timer next fires. It is Nothing until the first SetDelayedHint call,
   ''' and "" means show the default message.
   ''' </summary>
   Private sDelayedHint As String

   Private sHintclbCheckedListBox1 As String

   Public Sub InitOptions()
      'Fill Checklistbox1
      Dim sCheckItems() As String = {"Code Flow Explorer", _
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
                                     "XML Comments Preview"}

      clbCheckedListBox1.Items.AddRange(sCheckItems)
      clbCheckedListBox1.CheckOnClick = True


      ' Items are checked by position, so this sequence must follow the order of sCheckItems.
      ' Designer Explorer and XML Comments Preview default to checked, and the rest default to
      ' unchecked.
      Dim i As Byte = 0

      With clbCheckedListBox1
         .SetItemChecked(i, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CodeFlowExplorer", 0)))
         i += 1
         .SetItemChecked(i, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "DesignerExplorer", 1)))
         i += 1
         .SetItemChecked(i, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CodeAnalyzer", 0)))
         i += 1
         .SetItemChecked(i, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CodeLibraryExplorer", 0)))
         i += 1
         .SetItemChecked(i, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "DesignerAnalyzer", 0)))
         i += 1
         .SetItemChecked(i, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Find&Replace1", 0)))
         i += 1
         .SetItemChecked(i, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Find&Replace2", 0)))
         i += 1
         .SetItemChecked(i, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "FindReferences", 0)))
         i += 1
         .SetItemChecked(i, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "FindBookmarks", 0)))
         i += 1
         ' The "XMLAnalyzer" value belongs to the tenth item, "Code Commenting Analyzer".
         .SetItemChecked(i, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "XMLAnalyzer", 0)))
         i += 1
         .SetItemChecked(i, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ReviewString", 0)))
         i += 1
         .SetItemChecked(i, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "SpellingChecker", 0)))
         i += 1
         .SetItemChecked(i, CBool(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "XMLPreview", 1)))
      End With

   End Sub


   Public Sub SaveOptions()
      ' Items are matched by their display text here rather than by index, so renaming an item
      ' means changing both this text and the array in InitOptions.
      g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "CodeFlowExplorer", IIf(clbCheckedListBox1.CheckedItems.Contains("Code Flow Explorer"), 1, 0))
      g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "DesignerExplorer", IIf(clbCheckedListBox1.CheckedItems.Contains("Designer Explorer"), 1, 0))
      g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "CodeAnalyzer", IIf(clbCheckedListBox1.CheckedItems.Contains("Code Analyzer"), 1, 0))
      g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "CodeLibraryExplorer", IIf(clbCheckedListBox1.CheckedItems.Contains("Code Library Explorer"), 1, 0))
      g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "DesignerAnalyzer", IIf(clbCheckedListBox1.CheckedItems.Contains("Designer Analyzer"), 1, 0))
      g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Find&Replace1", IIf(clbCheckedListBox1.CheckedItems.Contains("Find & Replace 1"), 1, 0))
      g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Find&Replace2", IIf(clbCheckedListBox1.CheckedItems.Contains("Find & Replace 2"), 1, 0))
      g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "FindReferences", IIf(clbCheckedListBox1.CheckedItems.Contains("Find References"), 1, 0))
      g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "FindBookmarks", IIf(clbCheckedListBox1.CheckedItems.Contains("Find Bookmarks"), 1, 0))
      g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "XMLAnalyzer", IIf(clbCheckedListBox1.CheckedItems.Contains("Code Commenting Analyzer"), 1, 0))
      g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ReviewString", IIf(clbCheckedListBox1.CheckedItems.Contains("Strings Review"), 1, 0))
      g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "SpellingChecker", IIf(clbCheckedListBox1.CheckedItems.Contains("Spelling Checker"), 1, 0))
      g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "XMLPreview", IIf(clbCheckedListBox1.CheckedItems.Contains("XML Comments Preview"), 1, 0))

   End Sub

   Private Sub clbCheckedListBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles clbCheckedListBox1.Enter
      ' Keyboard focus shows the hint immediately, without going through the timer.
      RaiseEvent ShowHint(sHintclbCheckedListBox1)
   End Sub

   Private Sub SetHintVariables()
      sHintclbCheckedListBox1 = "Use this list to specify which CodeSMART toolwindows should be restored (in terms of visibility) at startup."

   End Sub

#Region "DELAYED HINT SETUP/TEARDOWN"

   ''' <summary>
   ''' Function calls to setup Delayed Hint stuff
   ''' </summary>
   Private Sub clbCheckedListBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles clbCheckedListBox1.MouseMove
      SetDelayedHint(e.X, e.Y, sHintclbCheckedListBox1)
   End Sub

   Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
      SetDelayedHint(X, Y, "")
   End Sub

   Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

      ' Or, unlike OrElse, always evaluates ShowDescription, so the stored hover position is
      ' updated on every move. The inner test decides alone, since it restarts the timer only when
      ' the hint text changes, or on the first call when sDelayedHint is still Nothing.
      If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
         If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
               oTmrDelayedHint = New Timers.Timer
               oTmrDelayedHint.Interval = 500
               oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start restarts the 500 ms countdown. For example, the pointer moving from
            ' the pane onto the list switches the hint from "" to the list text, and that hint
            ' appears 500 ms after this restart.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
         End If
      End If

   End Sub

   ''' <summary>
   ''' The timer's SynchronizingObject is the pane, so this runs on the UI thread, and
   ''' ShowHint handlers get called there too.
   ''' </summary>
   Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
      On Error Resume Next

      ' Stopping here makes each restart produce a single ShowHint, because the timer would
      ' otherwise keep firing every interval.
      oTmrDelayedHint.Stop()

      If sDelayedHint.Length > 0 Then
         RaiseEvent ShowHint(sDelayedHint)
      Else
         RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
      End If

   End Sub
#End Region

#Region "Delayed Hint Stuff"

   ''' <summary>
   ''' Passing (-1, -1) always returns True and leaves the stored position unchanged. Any other pair
   ''' returns False only when it repeats the last stored pair, and otherwise stores it.
   ''' </summary>
   Private Function ShowDescription(Optional ByVal X As Integer = -1, _
                                    Optional ByVal Y As Integer = -1) As Boolean

      If X = -1 And Y = -1 Then
         ShowDescription = True
      Else


         If X = nPreviousHoverX And Y = nPreviousHoverY Then
            ShowDescription = False
         Else
            nPreviousHoverY = Y
            nPreviousHoverX = X
            ShowDescription = True
         End If

      End If

   End Function

   ''' <summary>
   ''' The last coordinates seen by ShowDescription. They start at 0, and both the pane's and the
   ''' list's MouseMove write them, each in its own control's coordinates.
   ''' </summary>
   Dim nPreviousHoverY As Integer
   Dim nPreviousHoverX As Integer

   Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
      ' Moving over the pane outside the list schedules the empty hint, which the timer turns into
      ' the default message.
      ClearDescription(e.X, e.Y)
   End Sub

   Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      On Error Resume Next

      SetHintVariables()
      ' With (-1, -1) and an empty hint, the first call finds sDelayedHint Nothing and starts the
      ' timer, so the default message appears 500 ms after load.
      ClearDescription(-1, -1)
   End Sub

   Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
      ' The timer exists only if some hint was scheduled. Stopping it before Dispose keeps a
      ' pending Elapsed from raising ShowHint from a disposed pane.
      If oTmrDelayedHint IsNot Nothing Then
         oTmrDelayedHint.Stop()
         oTmrDelayedHint.Dispose()
         oTmrDelayedHint = Nothing
      End If
   End Sub
#End Region


End Class
