' Lets the user pick which tool windows are restored at startup, and supplies hint text for the
' pane. InitOptions fills a checked list with fourteen tool names and ticks each one from a
' setting under one registry subkey. SaveOptions writes each back as 1 or 0, finding items by
' their display text. Hints reach the host through ShowHint: entering the list raises it at once,
' while mouse movement over the list or the pane goes through SetDelayedHint, which restarts a 500
' ms timer only when the hint text changes. Load must fill the hint text before any of this runs.
Partial Friend Class ctlPane_Interface_ToolWindowRestore

    ''' <summary>
    ''' Subkey shared by InitOptions and SaveOptions, so both read and write the same values.
    ''' </summary>
    Private Const S_REG_KEY As String = "Settings\ToolWindowsRestore"
    ''' <summary>
    ''' Created on the first SetDelayedHint call and kept until the pane is disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Hint waiting for the timer; it is Nothing until the first SetDelayedHint call.
    ''' </summary>
    Private sDelayedHint As String
    Private sHintclbCheckedListBox1 As String

#Region "ShowHint Structure"

    ''' <summary>
    ''' The host shows HintMsg; an empty list hint is replaced by a default prompt before it is
    ''' raised.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

#End Region

    Public Sub New()

        InitializeComponent()

    End Sub

#Region " Options Init "

    Public Sub InitOptions()

        ' Array order is the index order used by SetItemChecked below, so reordering names here
        ' without reordering there ticks items from the wrong settings.
        Dim sCODESMART_TOOLTABS As String() = New String() { _
           "Code Explorer", _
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
           "XML Comments Preview" _
           }

        clbCheckedListBox1.Items.AddRange(sCODESMART_TOOLTABS)
        ' Toggles an item on the first click instead of needing a select click and then a check
        ' click.
        clbCheckedListBox1.CheckOnClick = True

        Dim index As Byte = 0

        With clbCheckedListBox1
            ' Offsets 0 to 13 follow the array order; Code Explorer and Designer Explorer default
            ' to ticked and all others to unticked when no value is stored.
            .SetItemChecked(index, g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CodeExplorer", 1))
            .SetItemChecked(index + 1, g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CodeFlowExplorer", 0))
            .SetItemChecked(index + 2, g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "DesignerExplorer", 1))
            .SetItemChecked(index + 3, g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CodeAnalyzer", 0))
            .SetItemChecked(index + 4, g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CodeLibraryExplorer", 0))
            .SetItemChecked(index + 5, g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "DesignerAnalyzer", 0))
            .SetItemChecked(index + 6, g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Find&Replace1", 0))
            .SetItemChecked(index + 7, g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Find&Replace2", 0))
            .SetItemChecked(index + 8, g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "FindReferences", 0))
            .SetItemChecked(index + 9, g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "FindBookmarks", 0))
            ' Position 10 is "Code Commenting Analyzer" but its key is "XMLAnalyzer"; position 11,
            ' "Strings Review", uses "ReviewString".
            .SetItemChecked(index + 10, g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "XMLAnalyzer", 0))
            .SetItemChecked(index + 11, g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ReviewString", 0))
            .SetItemChecked(index + 12, g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "SpellingChecker", 0))
            .SetItemChecked(index + 13, g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "XMLPreview", 0))
        End With

    End Sub

    Public Sub SaveOptions()

        With g_oAppSettings_HKCU
            ' Items are matched by exact display text, so renaming an item in the array without
            ' changing it here saves that setting as 0 every time.
            .SaveSetting(S_REG_KEY, "CodeExplorer", IIf(clbCheckedListBox1.CheckedItems.Contains("Code Explorer"), 1, 0))
            .SaveSetting(S_REG_KEY, "CodeFlowExplorer", IIf(clbCheckedListBox1.CheckedItems.Contains("Code Flow Explorer"), 1, 0))
            .SaveSetting(S_REG_KEY, "DesignerExplorer", IIf(clbCheckedListBox1.CheckedItems.Contains("Designer Explorer"), 1, 0))
            .SaveSetting(S_REG_KEY, "CodeAnalyzer", IIf(clbCheckedListBox1.CheckedItems.Contains("Code Analyzer"), 1, 0))
            .SaveSetting(S_REG_KEY, "CodeLibraryExplorer", IIf(clbCheckedListBox1.CheckedItems.Contains("Code Library Explorer"), 1, 0))
            .SaveSetting(S_REG_KEY, "DesignerAnalyzer", IIf(clbCheckedListBox1.CheckedItems.Contains("Designer Analyzer"), 1, 0))
            .SaveSetting(S_REG_KEY, "Find&Replace1", IIf(clbCheckedListBox1.CheckedItems.Contains("Find & Replace 1"), 1, 0))
            .SaveSetting(S_REG_KEY, "Find&Replace2", IIf(clbCheckedListBox1.CheckedItems.Contains("Find & Replace 2"), 1, 0))
            .SaveSetting(S_REG_KEY, "FindReferences", IIf(clbCheckedListBox1.CheckedItems.Contains("Find References"), 1, 0))
            .SaveSetting(S_REG_KEY, "FindBookmarks", IIf(clbCheckedListBox1.CheckedItems.Contains("Find Bookmarks"), 1, 0))
            .SaveSetting(S_REG_KEY, "XMLAnalyzer", IIf(clbCheckedListBox1.CheckedItems.Contains("Code Commenting Analyzer"), 1, 0))
            .SaveSetting(S_REG_KEY, "ReviewString", IIf(clbCheckedListBox1.CheckedItems.Contains("Strings Review"), 1, 0))
            .SaveSetting(S_REG_KEY, "SpellingChecker", IIf(clbCheckedListBox1.CheckedItems.Contains("Spelling Checker"), 1, 0))
            .SaveSetting(S_REG_KEY, "XMLPreview", IIf(clbCheckedListBox1.CheckedItems.Contains("XML Comments Preview"), 1, 0))
        End With

    End Sub

#End Region

#Region " Delayed Hint Control "

    ''' <summary>
    ''' Keyboard entry gets the hint at once, skipping the timer delay.
    ''' </summary>
    Private Sub clbCheckedListBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles clbCheckedListBox1.Enter
        RaiseEvent ShowHint(Me.sHintclbCheckedListBox1)
    End Sub

    Private Sub SetHintVariables()

        ' The only hint text this pane has; until this runs the field is Nothing.
        Me.sHintclbCheckedListBox1 = "Use this list specify which CodeSMART toolwindows should be restored (in terms of visibility) at startup."

    End Sub

    Private Sub clbCheckedListBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles clbCheckedListBox1.MouseMove
        SetDelayedHint(e.X, e.Y, Me.sHintclbCheckedListBox1)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' An empty hint makes the timer raise the default prompt when it elapses.
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        ' MouseMove can repeat at the same point; such calls with an unchanged hint are dropped
        ' here.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub

        ' VB string comparison treats "" and Nothing as equal, so without the Is Nothing test the
        ' first ClearDescription from Load would never start the timer.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then

            '// Set new description
            sDelayedHint = sHint

            '// Has the timer been created yet?
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            '// Restart the timer
            oTmrDelayedHint.Stop()
            ' Stop then Start resets the countdown, so the hint appears 500 ms after the last
            ' change of text, not after the first.
            oTmrDelayedHint.Start()

        End If

    End Sub

    ''' <summary>
    ''' The timer's SynchronizingObject is the pane, so Elapsed and the ShowHint it raises run on the
    ''' UI thread. Stopping here makes each restart fire only once; AutoReset
    ''' is true by default, so otherwise it would repeat every 500 ms.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        '// Stop the timer
        oTmrDelayedHint.Stop()

        '// Show the control hint
        If sDelayedHint.Length > 0 Then
            ' Raised once per restart; an empty pending hint gives the default prompt instead.
            RaiseEvent ShowHint(sDelayedHint)
        Else
            '// Clear the help
            RaiseEvent ShowHint("Select or move your mouse over a setting to see " & _
                                "a quick explanation here.")
        End If

    End Sub

#End Region

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        ' Static locals keep the last position between calls and start at 0, so a first call at
        ' (0, 0) returns False. List and pane moves share them even though each handler's X and Y
        ' are relative to its own control.
        Static iLastX, iLastY As Integer

        ' The (-1, -1) sentinel from Load always returns True and leaves the stored position
        ' unchanged.
        If X = -1 And Y = -1 Then
            '// Set the description
            ShowDescription = True
        ElseIf iLastX = X And iLastY = Y Then
            '// Mouse hasn't moved
            ShowDescription = False
        Else
            '// Mouse moved since we last looked
            iLastX = X
            iLastY = Y
            ' For example, (10, 5) then (10, 5) returns True and then False.
            ShowDescription = True
        End If

    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Moves over the list reach only the list's handler, so this runs only over the pane's own
        ' surface and clears the hint there.
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stopping and disposing here means the timer fires no more Elapsed events after the pane
        ' is gone.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error Resume Next

        ' Must come before ClearDescription, which starts the timer that later raises the default
        ' prompt.
        SetHintVariables()
        ClearDescription(-1, -1)

    End Sub

End Class
