''' <summary>
''' Lets the user turn each of eleven kinds of result highlighting on or off, and shows a one-line
''' explanation of the setting under the mouse or focus through the ShowHint event. InitOptions
''' loads each flag from the "Markers" settings key into its checkbox and keeps a snapshot of it.
''' SaveOptions writes the checkboxes back and sets HighlightModeChanged when any differs from that
''' snapshot, so InitOptions must run before SaveOptions. Hints arrive in two ways: focusing a
''' checkbox raises ShowHint at once, while mouse moves go through SetDelayedHint, which restarts a
''' 500 ms timer only when the hint text changes. Load fills the hint strings and queues the default
''' prompt.
''' </summary>
Friend Class ctlPane_CH_Results

    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' All eleven flags are stored as named values under this one settings key, read by InitOptions
    ''' and written by SaveOptions.
    ''' </summary>
    Private Const S_REG_KEY As String = "Markers"
    ''' <summary>
    ''' This and the ten fields below are snapshots taken by InitOptions; SaveOptions compares the
    ''' checkboxes against them to decide whether highlighting changed.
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
    ''' <summary>
    ''' Only SaveOptions sets this, and nothing in this class clears it, so after one save with a
    ''' change it stays True for the life of the pane even if later saves change nothing.
    ''' </summary>
    Private bHighlightModeChanged As Boolean = False

    Public ReadOnly Property HighlightModeChanged() As Boolean
        Get
            Return bHighlightModeChanged
        End Get
    End Property

    ''' <summary>
    ''' Each value defaults to 1 when missing, so a first run shows every highlight kind enabled,
    ''' and any nonzero stored number counts as checked. Each checkbox is set first and then copied
    ''' into its m_b field, so the snapshot matches exactly what the user sees.
    ''' </summary>
    Public Sub InitOptions()

        With g_oAppSettings_HKCU
            'highlighting modes
            '**** DEAD CODE
            chkEnableUnusedCode.Checked = (CInt(.GetSetting(S_REG_KEY, "MarkersDeadCodeEnabled", 1)) <> 0)
            m_bDeadCode = chkEnableUnusedCode.Checked
            '**** COMPLEXITY
            chkEnableCodeComplexity.Checked = (CInt(.GetSetting(S_REG_KEY, "MarkersCodeComplexityEnabled", 1)) <> 0)
            m_bCodeComplexity = chkEnableCodeComplexity.Checked
            '**** OPTIMIZATION
            chkEnableCodeOptimization.Checked = (CInt(.GetSetting(S_REG_KEY, "MarkersSpeedOptimizationEnabled", 1)) <> 0)
            m_bCodeOptimization = chkEnableCodeOptimization.Checked
            '**** STANDARDS
            chkEnableCodingStandards.Checked = (CInt(.GetSetting(S_REG_KEY, "MarkersCodingStandardsEnabled", 1)) <> 0)
            m_bCodingStandards = chkEnableCodingStandards.Checked
            '**** PROBLEMS
            chkEnablePotentialProblems.Checked = (CInt(.GetSetting(S_REG_KEY, "MarkersPotentialProblemsEnabled", 1)) <> 0)
            m_bPotentialProblems = chkEnablePotentialProblems.Checked
            '**** FIND_BOOKMARKS
            chkEnableBookmarks.Checked = (CInt(.GetSetting(S_REG_KEY, "MarkersFindBookmarksEnabled", 1)) <> 0)
            m_bBookmarks = chkEnableBookmarks.Checked
            '**** EXTENDED_FIND1
            chkExtendedFind1.Checked = (CInt(.GetSetting(S_REG_KEY, "MarkersExtFindEnabled1", 1)) <> 0)
            m_bExtFind1 = chkExtendedFind1.Checked
            '**** EXTENDED_FIND2
            chkExtendedFind2.Checked = (CInt(.GetSetting(S_REG_KEY, "MarkersExtFindEnabled2", 1)) <> 0)
            m_bExtFind2 = chkExtendedFind2.Checked
            '**** FIND_REFS
            chkFindRefs.Checked = (CInt(.GetSetting(S_REG_KEY, "MarkersFindRefsEnabled", 1)) <> 0)
            m_bFindRefs = chkFindRefs.Checked
            '**** REVIEW_STRINGS
            chkRevSrings.Checked = (CInt(.GetSetting(S_REG_KEY, "MarkersReviewStringsEnabled", 1)) <> 0)
            m_bRevStrings = chkRevSrings.Checked
            '**** SPELLING
            chkSpellChecker.Checked = (CInt(.GetSetting(S_REG_KEY, "MarkersSpellingCheckerEnabled", 1)) <> 0)
            m_bSpellChecker = chkSpellChecker.Checked
        End With
    End Sub

    ''' <summary>
    ''' Writes 1 or 0 for every checkbox whether or not it changed, then compares. If InitOptions
    ''' was not called first, every snapshot is False and any checked box counts as a change.
    ''' </summary>
    Public Sub SaveOptions()

        With g_oAppSettings_HKCU
            '**** highlighting modes
            '**** DEAD CODE 
            .SaveSetting(S_REG_KEY, "MarkersDeadCodeEnabled", IIf(chkEnableUnusedCode.Checked, 1, 0))
            '**** COMPLEXITY
            .SaveSetting(S_REG_KEY, "MarkersCodeComplexityEnabled", IIf(chkEnableCodeComplexity.Checked, 1, 0))
            '**** OPTIMIZATION
            .SaveSetting(S_REG_KEY, "MarkersSpeedOptimizationEnabled", IIf(chkEnableCodeOptimization.Checked, 1, 0))
            '**** STANDARDS
            .SaveSetting(S_REG_KEY, "MarkersCodingStandardsEnabled", IIf(chkEnableCodingStandards.Checked, 1, 0))
            '**** PROBLEMS
            .SaveSetting(S_REG_KEY, "MarkersPotentialProblemsEnabled", IIf(chkEnablePotentialProblems.Checked, 1, 0))
            '**** FIND_BOOKMARKS
            .SaveSetting(S_REG_KEY, "MarkersFindBookmarksEnabled", IIf(chkEnableBookmarks.Checked, 1, 0))
            '**** EXTENDED_FIND1
            .SaveSetting(S_REG_KEY, "MarkersExtFindEnabled1", IIf(chkExtendedFind1.Checked, 1, 0))
            '**** EXTENDED_FIND2
            .SaveSetting(S_REG_KEY, "MarkersExtFindEnabled2", IIf(chkExtendedFind2.Checked, 1, 0))
            '**** FIND_REFS
            .SaveSetting(S_REG_KEY, "MarkersFindRefsEnabled", IIf(chkFindRefs.Checked, 1, 0))
            '**** REVIEW_STRINGS
            .SaveSetting(S_REG_KEY, "MarkersReviewStringsEnabled", IIf(chkRevSrings.Checked, 1, 0))
            '**** SPELLING
            .SaveSetting(S_REG_KEY, "MarkersSpellingCheckerEnabled", IIf(chkSpellChecker.Checked, 1, 0))
            ' Not binds looser than =, so each clause reads Not (checkbox = snapshot). For
            ' example, dead code loaded as 1 (snapshot True) and then unchecked gives Not (False =
            ' True), which is True and flags a change. Or evaluates every clause.
            If Not chkEnableUnusedCode.Checked = m_bDeadCode Or _
               Not chkEnableCodeComplexity.Checked = m_bCodeComplexity Or _
               Not chkEnableCodeOptimization.Checked = m_bCodeOptimization Or _
               Not chkEnableCodingStandards.Checked = m_bCodingStandards Or _
               Not chkEnablePotentialProblems.Checked = m_bPotentialProblems Or _
               Not chkEnableBookmarks.Checked = m_bBookmarks Or _
               Not chkExtendedFind1.Checked = m_bExtFind1 Or _
               Not chkExtendedFind2.Checked = m_bExtFind2 Or _
               Not chkFindRefs.Checked = m_bFindRefs Or _
               Not chkRevSrings.Checked = m_bRevStrings Or _
               Not chkSpellChecker.Checked = m_bSpellChecker Then
                bHighlightModeChanged = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' Focus entering a checkbox, for example by Tab, raises its hint immediately and bypasses the
    ''' timer. sDelayedHint is left untouched, so a timer that is already running can still replace
    ''' this hint when it elapses.
    ''' </summary>
    Private Sub chkEnableCodeComplexity_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableCodeComplexity.Enter
        RaiseEvent ShowHint(sHintchkEnableCodeComplexity)
    End Sub

    Private Sub chkEnableCodeOptimization_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableCodeOptimization.Enter
        RaiseEvent ShowHint(sHintchkEnableCodeOptimization)
    End Sub

    Private Sub chkEnableCodingStandards_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableCodingStandards.Enter
        RaiseEvent ShowHint(sHintchkEnableCodingStandards)
    End Sub

    Private Sub chkEnablePotentialProblems_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnablePotentialProblems.Enter
        RaiseEvent ShowHint(sHintchkEnablePotentialProblems)
    End Sub

    Private Sub chkEnableUnusedCode_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableUnusedCode.Enter
        RaiseEvent ShowHint(sHintchkEnableUnusedCode)
    End Sub

    Private Sub chkExtendedFind1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExtendedFind1.Enter
        RaiseEvent ShowHint(sHintchkExtendedFind1)
    End Sub

    Private Sub chkExtendedFind2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExtendedFind2.Enter
        RaiseEvent ShowHint(sHintchkExtendedFind2)
    End Sub

    Private Sub chkFindRefs_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFindRefs.Enter
        RaiseEvent ShowHint(sHintchkFindRefs)
    End Sub

    Private Sub chkRevSrings_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRevSrings.Enter
        RaiseEvent ShowHint(sHintchkRevSrings)
    End Sub

    Private Sub chkSpellChecker_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSpellChecker.Enter
        RaiseEvent ShowHint(sHintchkSpellChecker)
    End Sub

    Private Sub chkEnableBookmarks_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableBookmarks.Enter
        RaiseEvent ShowHint(sHintchkEnableBookmarks)
    End Sub

#Region "Dynamic hints implementation and vars"

    ''' <summary>
    ''' Created on first use by SetDelayedHint and reused afterwards.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Holds the text the timer raises when it elapses. It is Nothing until the first
    ''' SetDelayedHint call; after that, an empty string stands for the default prompt.
    ''' </summary>
    Private sDelayedHint As String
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
    ''' Called from Load, so before Load every hint field is Nothing and the Enter and MouseMove
    ''' handlers would pass Nothing.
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
    ''' The coordinates are relative to the checkbox that raised the event, yet they land in the
    ''' same X and Y fields as the pane's own mouse moves.
    ''' </summary>
    Private Sub chkEnableCodeComplexity_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableCodeComplexity.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableCodeComplexity)
    End Sub

    Private Sub chkEnableCodeOptimization_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableCodeOptimization.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableCodeOptimization)
    End Sub

    Private Sub chkEnableCodingStandards_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableCodingStandards.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableCodingStandards)
    End Sub

    Private Sub chkEnablePotentialProblems_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnablePotentialProblems.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnablePotentialProblems)
    End Sub

    Private Sub chkEnableUnusedCode_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableUnusedCode.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableUnusedCode)
    End Sub

    Private Sub chkExtendedFind1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkExtendedFind1.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkExtendedFind1)
    End Sub

    Private Sub chkExtendedFind2_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkExtendedFind2.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkExtendedFind2)
    End Sub

    Private Sub chkFindRefs_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkFindRefs.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkFindRefs)
    End Sub

    Private Sub chkRevSrings_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkRevSrings.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkRevSrings)
    End Sub

    Private Sub chkSpellChecker_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkSpellChecker.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkSpellChecker)
    End Sub

    Private Sub chkEnableBookmarks_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableBookmarks.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableBookmarks)
    End Sub

    ''' <summary>
    ''' Passes no hint, so the empty default makes the timer raise the default prompt. Used for
    ''' moves over the pane background and at load.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' The first test drops a call only when the position is unchanged and the hint equals the
    ''' pending one; ShowDescription records any new position as a side effect. After that, the
    ''' timer restarts only when the text changes. Moving from (5,3) to (6,3) on one checkbox does
    ''' nothing, while moving onto the pane background switches to an empty hint and restarts the
    ''' 500 ms wait.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")

        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        ' VB's <> treats Nothing and "" as equal, so without the Is Nothing test the first
        ' ClearDescription from Load would never start the timer and the default prompt would not
        ' appear.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer

                ' A hint appears 500 ms after the pending text last changed.
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stopping before Start resets the countdown, so rapid switches between checkboxes
            ' raise only the last hint.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub

    ''' <summary>
    ''' The timer's SynchronizingObject is the pane, so Elapsed, and the ShowHint handlers reached
    ''' from here, run on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next

        ' Stopping here makes each Start produce a single Elapsed, since System.Timers.Timer
        ' otherwise repeats by default.
        oTmrDelayedHint.Stop()
        ' An empty pending text, as set by ClearDescription, selects the default prompt.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

    ''' <summary>
    ''' The last position seen by ShowDescription; both fields start at 0.
    ''' </summary>
    Private X As Integer
    Private Y As Integer
    ''' <summary>
    ''' Returns True when the position is new, or for the (-1,-1) pair, which skips the comparison
    ''' and leaves the stored position alone. On an unchanged position, Exit Function returns the
    ''' Boolean default, False. Because the fields start at 0, a first move at exactly (0,0) counts
    ''' as unchanged.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        ' And evaluates both comparisons; only the exact pair (-1,-1) takes this path.
        If X = -1 And Y = -1 Then Return True
        If Me.X = X And Me.Y = Y Then
            Exit Function
        Else
            Me.X = X
            Me.Y = Y
        End If

        Return True

    End Function

    ''' <summary>
    ''' Moves over the pane itself, outside any checkbox, replace the pending hint with the empty
    ''' one.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' The hint strings are filled before the first ClearDescription so that later MouseMove
    ''' handlers pass real text. ClearDescription(-1,-1) then starts the timer, so the default
    ''' prompt appears 500 ms after load.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error Resume Next

        SetHintVariables()
        ClearDescription(-1, -1)

    End Sub

#End Region 'Dynamic hints implementation and vars

End Class
