''' <summary>
''' A user-control options pane that loads and saves the History pane settings (pane height, maximum
''' items, double-click action, project-item tracking, read-only warning) from the user's registry
''' settings under one key. Edits are bounded by the Validated/LostFocus handlers, and SaveOptions
''' clamps them again before writing. It raises ShowHint at once when a control gains focus. On
''' mouse movement it raises ShowHint after a 500 ms delay through a shared timer and the
''' last-requested hint text. Load must run first, because SetHintVariables fills the hint strings
''' that every handler passes on.
''' </summary>
Friend Class ctlPane_SolutionExplorer_ResultPanes
    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Created lazily in SetDelayedHint and released in Me_Disposed; it is Nothing until the mouse
    ''' first moves over the pane or Load runs.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Private Const S_REG_KEY                 As String = "Solution Explorer"
#Region " Hint variables"
    ''' <summary>
    ''' Last hint requested by mouse movement. It stays Nothing until the first SetDelayedHint call,
    ''' and the empty string means the default prompt.
    ''' </summary>
    Private sDelayedHint                    As String
    Private sHinttxtMax                     As String
    Private sHinttxtMaxVisible              As String
    Private sHintoptDClick1                 As String
    Private sHintoptDClick2                 As String
    Private sHintchkBesidesCode             As String
    Private sHintchkShowWarning             As String
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each stored value falls back to its default when out of range, so a corrupt entry never
    ''' reaches the controls. For example, a stored height of 25 becomes 6.
    ''' </summary>
    Public Sub InitOptions()
        Dim iHistoryPaneHeight As Integer
        Dim iHistoryMaxItems As Integer
        With g_oAppSettings_HKCU
            iHistoryPaneHeight = CType(.GetSetting(S_REG_KEY, "HistoryPaneHeight", 6), Integer)
            If (iHistoryPaneHeight < 2) Or (iHistoryPaneHeight > 20) Then iHistoryPaneHeight = 6
            Me.txtMax.Text = CStr(iHistoryPaneHeight)

            iHistoryMaxItems = CType(.GetSetting(S_REG_KEY, "HistoryMaxItems", 20), Integer)
            If (iHistoryMaxItems < 2) Or (iHistoryMaxItems > 100) Then iHistoryMaxItems = 20
            ' The item count is raised to at least the pane height: stored values 4 and 6 give
            ' items 6.
            If iHistoryMaxItems < iHistoryPaneHeight Then iHistoryMaxItems = iHistoryPaneHeight
            Me.txtMaxVisible.Text = CStr(iHistoryMaxItems)

            ' Any nonzero stored value converts to True. The two option buttons are set as exact
            ' opposites, so exactly one is checked.
            Me.optDClick1.Checked = CType(.GetSetting(S_REG_KEY, "OpenWindow", 1), Boolean)
            Me.optDClick2.Checked = Not Me.optDClick1.Checked

            ' The checkbox is the inverse of ShowCEOnly: checked means stored 0, matching the
            ' inverted write in SaveOptions.
            Me.chkBesidesCode.Checked = Not CType(.GetSetting(S_REG_KEY, "ShowCEOnly", 1), Boolean)
            Me.chkShowWarning.Checked = CType(.GetSetting(S_REG_KEY, "ShowWarningsCSI", 1), Boolean)
        End With
    End Sub

    ''' <summary>
    ''' Non-numeric text leaves the local at 0, which fails the range check and saves the default.
    ''' For example, "abc" in txtMax saves 6. Unlike InitOptions, items are not raised to the pane
    ''' height here.
    ''' </summary>
    Public Sub SaveOptions()
        Dim iHistoryPaneHeight As Integer
        Dim iHistoryMaxItems As Integer
        With g_oAppSettings_HKCU
            If IsNumeric(Me.txtMax.Text) Then iHistoryPaneHeight = CType(Me.txtMax.Text, Integer)
            If (iHistoryPaneHeight < 2) Or (iHistoryPaneHeight > 20) Then iHistoryPaneHeight = 6
            .SaveSetting(S_REG_KEY, "HistoryPaneHeight", CStr(iHistoryPaneHeight))

            If IsNumeric(Me.txtMaxVisible.Text) Then iHistoryMaxItems = CType(Me.txtMaxVisible.Text, Integer)
            If (iHistoryMaxItems < 2) Or (iHistoryMaxItems > 100) Then iHistoryMaxItems = 20
            .SaveSetting(S_REG_KEY, "HistoryMaxItems", CStr(iHistoryMaxItems))

            ' Booleans are written as 1/0 so InitOptions' Boolean conversion reads them back
            ' consistently.
            .SaveSetting(S_REG_KEY, "OpenWindow", IIf(Me.optDClick1.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowCEOnly", IIf(Me.chkBesidesCode.Checked, 0, 1))

            .SaveSetting(S_REG_KEY, "ShowWarningsCSI", IIf(Me.chkShowWarning.Checked, 1, 0))
        End With
    End Sub

    ''' <summary>
    ''' Focus changes show their hint at once, bypassing the 500 ms mouse delay.
    ''' </summary>
    Private Sub txtMax_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMax.Enter
        RaiseEvent ShowHint(sHinttxtMax)
    End Sub

    Private Sub optDClick1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDClick1.Enter
        RaiseEvent ShowHint(sHintoptDClick1)
    End Sub

    Private Sub optDClick2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDClick2.Enter
        RaiseEvent ShowHint(sHintoptDClick2)
    End Sub

    ''' <summary>
    ''' Same bounds as Validated. CInt overflow (e.g. "99999999999") is caught and resets to "6".
    ''' Non-numeric text leaves i at 0, which also resets to "6". "2.6" rounds to 3 and is kept.
    ''' </summary>
    Private Sub txtMax_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMax.LostFocus
        Dim i As Integer
        Try
            If IsNumeric(Me.txtMax.Text) Then
                i = CInt(Me.txtMax.Text)
            End If
        Catch
            Me.txtMax.Text = "6"
            Exit Sub
        End Try
        If (i < 2) Or (i > 20) Then Me.txtMax.Text = "6"
    End Sub

    ''' <summary>
    ''' Repeats the LostFocus check, so the text is corrected whichever event the focus change
    ''' raises.
    ''' </summary>
    Private Sub txtMax_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMax.Validated
        Dim i As Integer
        Try
            If IsNumeric(Me.txtMax.Text) Then
                i = CInt(Me.txtMax.Text)
            End If
        Catch
            Me.txtMax.Text = "6"
            Exit Sub
        End Try
        If (i < 2) Or (i > 20) Then Me.txtMax.Text = "6"
    End Sub

    ''' <summary>
    ''' Must run before any hint is raised; until then the hint fields are Nothing.
    ''' </summary>
    Private Sub SetHintVariables()
        sHinttxtMax = "Enter the maximum number of visible History items."
        sHinttxtMaxVisible = "Enter the maximum number of History items to be mounted in pane."
        sHintoptDClick1 = "CodeSMART should open the code/designer window corresponding to double-clicked nodes in Navigation Helper panes."
        sHintoptDClick2 = "CodeSMART should select the correspondent Code Explorer items corresponding to double-clicked nodes in Navigation Helper panes."
        sHintchkBesidesCode = "Check this option if you want project items to also be added in the History pane."
        sHintchkShowWarning = "Check this option to be notified when projects' corresponding '*.csi' files are read-only and thus History and Workbench items cannot be saved."
    End Sub

    ''' <summary>
    ''' Coordinates are relative to each control. Equal numbers from a different control still get
    ''' through because the hint text differs.
    ''' </summary>
    Private Sub txtMax_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMax.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtMax)
    End Sub

    Private Sub optDClick1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles optDClick1.MouseMove
        SetDelayedHint(e.X, e.Y, sHintoptDClick1)
    End Sub

    Private Sub optDClick2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles optDClick2.MouseMove
        SetDelayedHint(e.X, e.Y, sHintoptDClick2)
    End Sub

    Private Sub txtMaxVisible_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMaxVisible.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtMaxVisible)
    End Sub

    Private Sub chkBesidesCode_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkBesidesCode.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkBesidesCode)
    End Sub

    Private Sub chkShowWarning_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkShowWarning.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkShowWarning)
    End Sub

    ''' <summary>
    ''' Passes no hint, so the delayed text becomes empty and the timer later shows the default
    ''' prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' ShowDescription is called first on every move so its stored position is updated even when
    ''' the hint is unchanged.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' MouseMove can fire with an unchanged position; such repeats are ignored unless the hint
        ' changes.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        ' First call: Nothing <> "" does not hold in VB string comparison, so the Is Nothing test
        ' is what lets Load's ClearDescription(-1, -1) start the timer.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            Me.sDelayedHint = sHint
            'delayed hint
            If oTmrDelayedHint Is Nothing Then
                ' The SynchronizingObject marshals Elapsed onto the pane's thread.
                oTmrDelayedHint = New Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            ' Stop then Start restarts the 500 ms countdown, so only a hint that stays requested
            ' for the full delay is shown.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on the UI thread as the SynchronizingObject is the
    ''' pane, so ShowHint handlers run on the UI thread here.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping here makes the timer fire once per request rather than repeating every 500 ms.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    ''' <summary>
    ''' -1,-1 forces True without touching the stored position. Otherwise it returns False only when
    ''' the point equals the previous one.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        'static values
        Static iPreviousX As Integer
        Static iPreviousY As Integer
        If (X = -1) And (Y = -1) Then
            'special case: force showing description
            Return True
        ElseIf (iPreviousX = X) And (iPreviousY = Y) Then
            'don't show description if the mouse position is unchanged
            Return False
        Else
            iPreviousX = X
            iPreviousY = Y
            Return True
        End If
    End Function

    ''' <summary>
    ''' Movement over the pane's empty area clears back to the default prompt after the delay.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Errors are suppressed so a failure here does not stop the pane loading. Load then forces the
    ''' default prompt through ClearDescription(-1, -1).
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    ''' <summary>
    ''' Stopping and releasing the timer keeps Elapsed from raising ShowHint for a disposed pane.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Bounds are 2 to 100 with default "20". Overflowing or out-of-range text resets the same way
    ''' as txtMax.
    ''' </summary>
    Private Sub txtMaxVisible_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxVisible.Validated
        Dim i As Integer
        Try
            If IsNumeric(Me.txtMaxVisible.Text) Then
                i = CInt(Me.txtMaxVisible.Text)
            End If
        Catch
            Me.txtMaxVisible.Text = "20"
            Exit Sub
        End Try
        If (i < 2) Or (i > 100) Then Me.txtMaxVisible.Text = "20"
    End Sub

    ''' <summary>
    ''' Immediate hint on focus, like the other Enter handlers.
    ''' </summary>
    Private Sub txtMaxVisible_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxVisible.Enter
        RaiseEvent ShowHint(sHinttxtMaxVisible)
    End Sub

    Private Sub chkBesidesCode_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBesidesCode.Enter
        RaiseEvent ShowHint(sHintchkBesidesCode)
    End Sub

    Private Sub chkShowWarning_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowWarning.Enter
        RaiseEvent ShowHint(sHintchkShowWarning)
    End Sub
End Class
