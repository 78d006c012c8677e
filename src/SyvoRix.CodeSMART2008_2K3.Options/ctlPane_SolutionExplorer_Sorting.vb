' Backs an options pane that loads and saves Solution Explorer node-sorting settings and shows a
' short hint for each control. InitOptions fills the controls from g_oAppSettings_HKCU under one
' section, and SaveOptions writes them back as 1 or 0. Selecting alphabetic sorting is undone at
' once with a warning, so the three dependent checkboxes stay disabled. Focus on a control raises
' ShowHint straight away. Mouse movement goes through SetDelayedHint, which restarts a 500 ms
' timer whenever the hint text changes; the timer then raises ShowHint with that text or a default
' prompt.
Imports SolvaRen

Friend Class ctlPane_SolutionExplorer_Sorting

#Region "EVENTS"

    Public Sub InitOptions()
        ' Set for the duration of loading.
        bFromInitOptions = True

        'get settings
        With g_oAppSettings_HKCU
            'Sort alphabetically
            radSortAlpha.Checked = False

            'Exactly as in code
            radSortIgnore.Checked = True

            'Group nodes by type
            chkGroupByType.Checked = CInt(.GetSetting(S_REG_KEY, "CEGroupByType", 1)) <> 0

            'Place public and internal/friend nodes first
            chkGroupPublic.Checked = CInt(.GetSetting(S_REG_KEY, "CEGroupPublic", 1)) <> 0

            'Leave enums, structs and maps sorted exactly as in code
            chkLeaveEnums.Checked = CInt(.GetSetting(S_REG_KEY, "CESortEnumsStructsMapsAsInCode", 1)) <> 0

            ' radSortAlpha was just cleared, so these three boxes always end up disabled here.
            chkLeaveEnums.Enabled = radSortAlpha.Checked
            chkGroupByType.Enabled = radSortAlpha.Checked
            chkGroupPublic.Enabled = radSortAlpha.Checked
        End With 'g_oAppSettings_HKCU

        bFromInitOptions = False
    End Sub

    Public Sub SaveOptions()
        With g_oAppSettings_HKCU
            ' Each value is written as 1 or 0, the form InitOptions reads back with its nonzero
            ' test.
            .SaveSetting(S_REG_KEY, "SortCENodes", IIf(radSortAlpha.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "CEGroupByType", IIf(chkGroupByType.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "CEGroupPublic", IIf(chkGroupPublic.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "CESortEnumsStructsMapsAsInCode", IIf(chkLeaveEnums.Checked, 1, 0))
        End With 'g_oAppSettings_HKCU
    End Sub

#End Region '/EVENTS

#Region "VARIABLE DECLARATION"
#Region "TYPE DECLARATION"

    ''' <summary>
    ''' Carries the hint text from this pane to whoever handles ShowHint.
    ''' </summary>
    Public Delegate Sub ShowHintEventHandler(ByVal HintMsg As String)

#End Region '/TYPE DECLARATION
#Region "CONSTANT INITIALIZATION"

    ''' <summary>
    ''' Section name for every value this pane reads and writes.
    ''' </summary>
    Const S_REG_KEY As String = "Solution Explorer"

#End Region '/ CONSTANT INITIALIZATION

    ''' <summary>
    ''' Set on the first CheckedChanged and cleared by the nested one caused by resetting
    ''' radSortAlpha. This lets the handler ignore the event its own reset raises.
    ''' </summary>
    Dim bPreventReentrance_radSortAlpha As Boolean

    Dim bFromInitOptions As Boolean

    'for delayed hints
    Dim WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Hint queued for the timer; Nothing until Me_Load first calls ClearDescription.
    ''' </summary>
    Dim sDelayedHint As String

    'hint variables
    Dim sHintradSortAlpha As String
    Dim sHintradSortIgnore As String
    Dim sHintchkGroupByType As String
    Dim sHintchkGroupPublic As String
    Dim sHintchkLeaveEnums As String

    Public Event ShowHint As ShowHintEventHandler

#End Region '/VARIABLE DECLARATION
#Region "EVENTS"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
    End Sub

#Region "TAB PAGE EVENTS"

    Private Sub radSortAlpha_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radSortAlpha.CheckedChanged
        On Error Resume Next
        Dim om_SuppGlobal As New CSuppGlobal

        ' The reset below raises CheckedChanged again. That nested call finds the flag set, clears
        ' it and leaves, so the warning is shown only once.
        If bPreventReentrance_radSortAlpha Then
            bPreventReentrance_radSortAlpha = False
            Exit Sub
        Else
            bPreventReentrance_radSortAlpha = True
        End If

        ' Any attempt to select alphabetic sorting is reverted and focus moves to the exact-order
        ' option.
        radSortAlpha.Checked = False
        radSortIgnore.Checked = True
        radSortIgnore.Focus()
        om_SuppGlobal.ShowWarning("Advanced node sorting is not available in the evaluation version.")
        Exit Sub
    End Sub

    Private Sub ctlPane_SolutionExplorer_Sorting_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' Only chkGroupPublic is resynced here; the other two boxes keep the state InitOptions
        ' gave them.
        chkGroupPublic.Enabled = radSortAlpha.Checked
    End Sub

    Private Sub SetHintVariables()
        sHintradSortAlpha = "Check this option to ensure code elements in the Code Explorer tree are sorted alphanumerically."
        sHintradSortIgnore = "Check this option to ensure code elements in the Code Explorer tree are sorted after their position in code."
        sHintchkGroupByType = "Check this option if you want code element nodes in the Code Explorer to be grouped based on their type."
        sHintchkGroupPublic = "With this option checked, CodeSMART will place public member nodes in front of non-public ones (requires the 'Use bold font for public members' option)."
        sHintchkLeaveEnums = "Check this option to insure enum, struct and map items are displayed within their parents exactly as in code."
    End Sub

    Private Sub radSortAlpha_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radSortAlpha.Enter
        RaiseEvent ShowHint(sHintradSortAlpha)
    End Sub

    Private Sub radSortIgnore_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radSortIgnore.Enter
        RaiseEvent ShowHint(sHintradSortIgnore)
    End Sub

    Private Sub chkGroupByType_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGroupByType.Enter
        RaiseEvent ShowHint(sHintchkGroupByType)
    End Sub

    Private Sub chkGroupPublic_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGroupPublic.Enter
        RaiseEvent ShowHint(sHintchkGroupPublic)
    End Sub

    Private Sub chkLeaveEnums_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLeaveEnums.Enter
        RaiseEvent ShowHint(sHintchkLeaveEnums)
    End Sub

    Private Sub chkLeaveEnums_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkLeaveEnums.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkLeaveEnums)
    End Sub

    Private Sub radSortAlpha_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radSortAlpha.MouseMove
        SetDelayedHint(e.X, e.Y, sHintradSortAlpha)
    End Sub

    Private Sub radSortIgnore_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radSortIgnore.MouseMove
        SetDelayedHint(e.X, e.Y, sHintradSortIgnore)
    End Sub

    Private Sub chkGroupByType_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGroupByType.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkGroupByType)
    End Sub

    Private Sub chkGroupPublic_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkGroupPublic.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkGroupPublic)
    End Sub

    ''' <summary>
    ''' Passes no hint, so the empty string is queued and the timer later shows the default prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Repeated MouseMove events at the same coordinates with the same hint are ignored, so the
        ' countdown is not restarted while the mouse rests.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        'if not same show message after some time
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint
            ' The timer is created lazily on first use and then reused for the life of the pane.
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            ' Stop then Start restarts the 500 ms interval, so only the last hint change within it
            ' gets shown.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on the UI thread as the SynchronizingObject is the
    ''' pane, so ShowHint handlers run on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        ' The timer is one-shot in effect; it runs again only when SetDelayedHint restarts it.
        oTmrDelayedHint.Stop()
        ' sDelayedHint is always assigned before the timer starts, so it is at least "" here.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        ' Static locals keep their values between calls and start at 0.
        Static LastX, LastY As Integer

        ' (-1,-1) always returns True and leaves the stored position unchanged.
        If X = -1 And Y = -1 Then
            ShowDescription = True
        Else
            ' Example: a call with (10,5) stores the point and returns True; a second call with
            ' (10,5) returns False.
            If LastX = X And LastY = Y Then
                'mouse pointer is at the same position so exit sub
                ShowDescription = False
            Else
                LastX = X
                LastY = Y
                ShowDescription = True
            End If
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Moving over the pane background, outside any control, queues the default prompt.
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' Hint strings must be set before any Enter or MouseMove handler reads them.
        SetHintVariables()
        ' Queues the default prompt so it appears 500 ms after the pane loads.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' The timer exists only after the first SetDelayedHint call, hence the Nothing check.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

#End Region '/TAB PAGE EVENTS

#End Region '/EVENTS

End Class 'ctlPane_SolutionExplorer_Sorting
