' Loads eleven on/off highlight settings from the "Markers" section of a settings store into
' checkboxes and writes them back as 1 or 0. It also reports through HighlightModeChanged whether
' any box differs from the value loaded. Hints reach the host through the ShowHint event in two
' ways: keyboard focus on a checkbox raises ShowHint at once, while mouse movement over a checkbox
' or the pane goes through a 500 ms timer. InitOptions must run before SaveOptions, because
' SaveOptions compares against the values InitOptions stored. Load must run before any hint is
' raised, because Load fills the hint texts.
Imports System.Windows.Forms
Imports System.Timers

' Highlight results
Friend Class ctlPane_CH_Results

    ''' <summary>
    ''' Section name shared by every read in InitOptions and every write in SaveOptions.
    ''' </summary>
    Private Const S_REG_KEY = "Markers"

    ''' <summary>
    ''' These fields hold the checkbox states as loaded by InitOptions, and SaveOptions compares
    ''' against them. They are not refreshed after a save, so a second SaveOptions compares against
    ''' the first load. Without InitOptions they stay False, and any checked box then counts as a
    ''' change.
    ''' </summary>
    Private m_bDeadCode As Boolean
    Private m_bCodeComplexity As Boolean
    Private m_bCodeOptimization As Boolean
    Private m_bCodingStandards As Boolean
    Private m_bPotentialProblems As Boolean
    Private m_bBookmarks As Boolean
    Private m_bExtFind1 As Boolean
    Private m_bExtFind2 As Boolean
    Private m_bFindRefs As Boolean
    Private m_bRevStrings As Boolean
    Private m_bSpellChecker As Boolean

#Region "Options Management - Save Options"

    ''' <summary>
    ''' Only SaveOptions sets this, and nothing shown sets it back to False, so once True it stays
    ''' True for the life of the pane.
    ''' </summary>
    Private bHighlightModeChanged As Boolean = False
    Public ReadOnly Property HighlightModeChanged As Boolean
        Get
            Return bHighlightModeChanged
        End Get
    End Property


    ''' <summary>
    ''' Inits pane options.
    ''' </summary>
    Public Sub InitOptions()

        ' Each setting defaults to 1, so a missing value shows as checked. Any non-zero stored
        ' number also counts as checked; for example, 2 reads as enabled. Each checkbox's state is
        ' copied into its snapshot field right after it is set.
        Dim oStg As DraraRen.CAppSettings = g_oAppSettings_HKCU
        chkEnableUnusedCode.Checked = CInt(oStg.GetSetting(S_REG_KEY, "MarkersDeadCodeEnabled", 1)) <> 0
        m_bDeadCode = chkEnableUnusedCode.Checked
        chkEnableCodeComplexity.Checked = CInt(oStg.GetSetting(S_REG_KEY, "MarkersCodeComplexityEnabled", 1)) <> 0
        m_bCodeComplexity = chkEnableCodeComplexity.Checked
        chkEnableCodeOptimization.Checked = CInt(oStg.GetSetting(S_REG_KEY, "MarkersSpeedOptimizationEnabled", 1)) <> 0
        m_bCodeOptimization = chkEnableCodeOptimization.Checked
        chkEnableCodingStandards.Checked = CInt(oStg.GetSetting(S_REG_KEY, "MarkersCodingStandardsEnabled", 1)) <> 0
        m_bCodingStandards = chkEnableCodingStandards.Checked
        chkEnablePotentialProblems.Checked = CInt(oStg.GetSetting(S_REG_KEY, "MarkersPotentialProblemsEnabled", 1)) <> 0
        m_bPotentialProblems = chkEnablePotentialProblems.Checked
        chkEnableBookmarks.Checked = CInt(oStg.GetSetting(S_REG_KEY, "MarkersFindBookmarksEnabled", 1)) <> 0
        m_bBookmarks = chkEnableBookmarks.Checked
        chkExtendedFind1.Checked = CInt(oStg.GetSetting(S_REG_KEY, "MarkersExtFindEnabled1", 1)) <> 0
        m_bExtFind1 = chkExtendedFind1.Checked
        chkExtendedFind2.Checked = CInt(oStg.GetSetting(S_REG_KEY, "MarkersExtFindEnabled2", 1)) <> 0
        m_bExtFind2 = chkExtendedFind2.Checked
        chkFindRefs.Checked = CInt(oStg.GetSetting(S_REG_KEY, "MarkersFindRefsEnabled", 1)) <> 0
        m_bFindRefs = chkFindRefs.Checked
        chkRevSrings.Checked = CInt(oStg.GetSetting(S_REG_KEY, "MarkersReviewStringsEnabled", 1)) <> 0
        m_bRevStrings = chkRevSrings.Checked
        chkSpellChecker.Checked = CInt(oStg.GetSetting(S_REG_KEY, "MarkersSpellingCheckerEnabled", 1)) <> 0
        m_bSpellChecker = chkSpellChecker.Checked
        ' Only the local reference is cleared; the shared settings object itself is untouched.
        oStg = Nothing

    End Sub

    ''' <summary>
    ''' Saves pane options.
    ''' </summary>
    Public Sub SaveOptions()

        ' All eleven values are written on every call, whether or not they changed.
        Dim oStg As DraraRen.CAppSettings = g_oAppSettings_HKCU
        oStg.SaveSetting(S_REG_KEY, "MarkersDeadCodeEnabled", IIf(chkEnableUnusedCode.Checked, 1, 0))
        oStg.SaveSetting(S_REG_KEY, "MarkersCodeComplexityEnabled", IIf(chkEnableCodeComplexity.Checked, 1, 0))
        oStg.SaveSetting(S_REG_KEY, "MarkersSpeedOptimizationEnabled", IIf(chkEnableCodeOptimization.Checked, 1, 0))
        oStg.SaveSetting(S_REG_KEY, "MarkersCodingStandardsEnabled", IIf(chkEnableCodingStandards.Checked, 1, 0))
        oStg.SaveSetting(S_REG_KEY, "MarkersPotentialProblemsEnabled", IIf(chkEnablePotentialProblems.Checked, 1, 0))
        oStg.SaveSetting(S_REG_KEY, "MarkersFindBookmarksEnabled", IIf(chkEnableBookmarks.Checked, 1, 0))
        oStg.SaveSetting(S_REG_KEY, "MarkersExtFindEnabled1", IIf(chkExtendedFind1.Checked, 1, 0))
        oStg.SaveSetting(S_REG_KEY, "MarkersExtFindEnabled2", IIf(chkExtendedFind2.Checked, 1, 0))
        oStg.SaveSetting(S_REG_KEY, "MarkersFindRefsEnabled", IIf(chkFindRefs.Checked, 1, 0))
        oStg.SaveSetting(S_REG_KEY, "MarkersReviewStringsEnabled", IIf(chkRevSrings.Checked, 1, 0))
        oStg.SaveSetting(S_REG_KEY, "MarkersSpellingCheckerEnabled", IIf(chkSpellChecker.Checked, 1, 0))

        ' The flag is set if any box differs from its loaded state; for example, loaded True and
        ' now unchecked gives True <> False. Or evaluates every comparison, which does no harm
        ' here because none has side effects.
        If chkEnableUnusedCode.Checked <> m_bDeadCode Or _
            chkEnableCodeComplexity.Checked <> m_bCodeComplexity Or _
            chkEnableCodeOptimization.Checked <> m_bCodeOptimization Or _
            chkEnableCodingStandards.Checked <> m_bCodingStandards Or _
            chkEnablePotentialProblems.Checked <> m_bPotentialProblems Or _
            chkEnableBookmarks.Checked <> m_bBookmarks Or _
            chkExtendedFind1.Checked <> m_bExtFind1 Or _
            chkExtendedFind2.Checked <> m_bExtFind2 Or _
            chkFindRefs.Checked <> m_bFindRefs Or _
            chkRevSrings.Checked <> m_bRevStrings Or _
            chkSpellChecker.Checked <> m_bSpellChecker Then
            bHighlightModeChanged = True
        End If

    End Sub

#End Region

#Region "Options Management - Get/Save Descriptions"

    ''' <summary>
    ''' The host decides where the hint text is shown; this pane only supplies the string.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)
    ''' <summary>
    ''' The Enter handlers raise the hint with no delay and leave sDelayedHint unchanged, so the
    ''' mouse-driven timer state is unaffected by focus changes.
    ''' </summary>
    Private Sub chkEnableCodeComplexity_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableCodeComplexity.Enter
        RaiseEvent ShowHint(sHintchkEnableCodeComplexity)
    End Sub
    Private Sub chkEnableCodeOptimization_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableCodeOptimization.Enter
        RaiseEvent ShowHint(sHintchkEnableCodeOptimization)
    End Sub
    Private Sub chkEnableCodingStandards_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableCodingStandards.Enter
        RaiseEvent ShowHint(sHintchkEnableCodingStandards)
    End Sub
    Private Sub chkEnablePotentialProblems_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnablePotentialProblems.Enter
        RaiseEvent ShowHint(sHintchkEnablePotentialProblems)
    End Sub
    Private Sub chkEnableUnusedCode_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableUnusedCode.Enter
        RaiseEvent ShowHint(sHintchkEnableUnusedCode)
    End Sub
    Private Sub chkExtendedFind1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExtendedFind1.Enter
        RaiseEvent ShowHint(sHintchkExtendedFind1)
    End Sub
    Private Sub chkExtendedFind2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExtendedFind2.Enter
        RaiseEvent ShowHint(sHintchkExtendedFind2)
    End Sub
    Private Sub chkFindRefs_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFindRefs.Enter
        RaiseEvent ShowHint(sHintchkFindRefs)
    End Sub
    Private Sub chkRevSrings_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRevSrings.Enter
        RaiseEvent ShowHint(sHintchkRevSrings)
    End Sub
    Private Sub chkSpellChecker_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSpellChecker.Enter
        RaiseEvent ShowHint(sHintchkSpellChecker)
    End Sub
    Private Sub chkEnableBookmarks_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableBookmarks.Enter
        RaiseEvent ShowHint(sHintchkEnableBookmarks)
    End Sub


    ''' <summary>
    ''' The timer is created on first use in SetDelayedHint and released in Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Holds the hint text most recently requested by mouse movement. It starts as Nothing, and
    ''' String.Equals treats "" and Nothing as different, so the first ClearDescription call from
    ''' Load still starts the timer.
    ''' </summary>
    Private sDelayedHint As String

    ''' <summary>
    ''' These stay Nothing until SetHintVariables runs from Load.
    ''' </summary>
    Private sHintchkEnableCodeComplexity As String
    Private sHintchkEnableCodeOptimization As String
    Private sHintchkEnableCodingStandards As String
    Private sHintchkEnablePotentialProblems As String
    Private sHintchkEnableUnusedCode As String
    Private sHintchkExtendedFind1 As String
    Private sHintchkExtendedFind2 As String
    Private sHintchkFindRefs As String
    Private sHintchkRevSrings As String
    Private sHintchkSpellChecker As String
    Private sHintchkEnableBookmarks As String

    ''' <summary>
    ''' Sets text of controls' hints.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintchkEnableCodeComplexity = "Check this in order to highlight code complexity issues."
        sHintchkEnableCodeOptimization = "Check this in order to highlight code optimization issues."
        sHintchkEnableCodingStandards = "Check this in order to highlight coding standards issues."
        sHintchkEnablePotentialProblems = "Check this in order to highlight potential problems."
        sHintchkEnableUnusedCode = "Check this in order to highlight dead code."
        sHintchkExtendedFind1 = "Check this in order to highlight extended find results from the 'Find && Replace 1' pane."
        sHintchkExtendedFind2 = "Check this in order to highlight extended find results from the 'Find && Replace 2' pane."
        sHintchkFindRefs = "Check this in order to highlight find references results."
        sHintchkRevSrings = "Check this in order to highlight strings review results."
        sHintchkSpellChecker = "Check this in order to highlight spelling checker results."
        sHintchkEnableBookmarks = "Check this in order to highlight find bookmarks search results."
    End Sub

    ''' <summary>
    ''' Each checkbox's MouseMove passes coordinates relative to that checkbox, along with the hint
    ''' text for that checkbox.
    ''' </summary>
    Private Sub chkEnableCodeComplexity_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableCodeComplexity.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableCodeComplexity)
    End Sub
    Private Sub chkEnableCodeOptimization_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableCodeOptimization.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableCodeOptimization)
    End Sub
    Private Sub chkEnableCodingStandards_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableCodingStandards.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableCodingStandards)
    End Sub
    Private Sub chkEnablePotentialProblems_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnablePotentialProblems.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnablePotentialProblems)
    End Sub
    Private Sub chkEnableUnusedCode_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableUnusedCode.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableUnusedCode)
    End Sub
    Private Sub chkExtendedFind1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkExtendedFind1.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkExtendedFind1)
    End Sub
    Private Sub chkExtendedFind2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkExtendedFind2.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkExtendedFind2)
    End Sub
    Private Sub chkFindRefs_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkFindRefs.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkFindRefs)
    End Sub
    Private Sub chkRevSrings_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkRevSrings.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkRevSrings)
    End Sub
    Private Sub chkSpellChecker_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkSpellChecker.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkSpellChecker)
    End Sub
    Private Sub chkEnableBookmarks_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableBookmarks.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableBookmarks)
    End Sub

    ''' <summary>
    ''' Sets empty hint.
    ''' </summary>
    ''' <param name="X">"X" coordinate.</param>
    ''' <param name="Y">"Y" coordinate.</param>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' An empty hint makes the Elapsed handler show the default prompt instead.
        SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' Starts delayed hint.
    ''' </summary>
    ''' <param name="X">"X" coordinate.</param>
    ''' <param name="Y">"Y" coordinate.</param>
    ''' <param name="sHint">Text to show.</param>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Repeated MouseMove events at an unchanged position do nothing, unless the hint changed.
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            ' The timer restarts only when the hint text changes. Moving within the same checkbox
            ' therefore leaves the running countdown alone, and once the hint has been shown it is
            ' not raised again. ShowDescription is still called in the outer test because Or
            ' evaluates both sides, so the last coordinates are always recorded.
            If Not String.Equals(sHint, sDelayedHint) Then
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New Timers.Timer
                    ' Stop followed by Start restarts the 500 ms countdown. For example, moving
                    ' onto one checkbox at 0 ms and then onto the pane background at 300 ms
                    ' replaces the hint with "", so the default prompt appears at about 800 ms and
                    ' the checkbox hint never appears.
                    oTmrDelayedHint.Interval = 500
                    ' Without this, Elapsed would fire on a thread-pool thread and ShowHint
                    ' handlers would touch UI from that thread.
                    oTmrDelayedHint.SynchronizingObject = Me
                End If
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' With the pane as SynchronizingObject, System.Timers.Timer raises Elapsed on the UI thread,
    ''' so ShowHint raised from here arrives on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        ' Errors raised inside ShowHint handlers are swallowed here rather than escaping from the
        ' timer event.
        On Error Resume Next
        ' System.Timers.Timer repeats by default, so stopping here makes each countdown fire once.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' Last coordinates seen by ShowDescription; both start at 0.
    ''' </summary>
    Private Dim m_iLastX As Integer
    Private Dim m_iLastY As Integer

    ''' <summary>
    ''' Shows hint.
    ''' </summary>
    ''' <param name="X">"X" coordinate.</param>
    ''' <param name="Y">"Y" coordinate.</param>
    ''' <returns>Returns True if pane should show description.</returns>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        ' The pair -1, -1 is a sentinel: it always returns True and does not overwrite the stored
        ' coordinates. And evaluates both comparisons, and the result is the same as a
        ' short-circuit test would give.
        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            ' The coordinates are relative to whichever control raised the event. The same X and Y
            ' coming from a different checkbox therefore also counts as unchanged; SetDelayedHint
            ' then goes by the hint text.
            If m_iLastX = X And m_iLastY = Y Then
                ShowDescription = False
            Else
                m_iLastX = X
                m_iLastY = Y
                ShowDescription = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Movement over the pane background, outside any checkbox, requests the empty hint, so the
    ''' default prompt follows after the delay.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Errors during hint setup are ignored so that loading the pane continues.
        On Error Resume Next
        SetHintVariables()
        ' The sentinel coordinates and an empty hint start the timer, so the default prompt
        ' appears about 500 ms after load.
        ClearDescription(-1, -1)
    End Sub

    ''' <summary>
    ''' Stops and disposes the timer. Assigning Nothing to the WithEvents field also detaches the
    ''' Elapsed handler from it.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

#End Region

End Class
