' Loads and saves the Solution Explorer options through g_oAppSettings_HKCU, and shows a hint for
' whichever setting the user focuses or points at. InitOptions fills the controls from stored
' values and SaveOptions writes them back. Both clamp each number to the same range and default.
' Focusing a control raises ShowHint at once. Mouse movement instead queues the hint text in
' SetDelayedHint, and a 500 ms timer raises it later. SetHintVariables must fill the hint strings,
' which Load does, before any hint can carry text.
Imports System.Timers

Partial Friend Class ctlPane_SolutionExplorer_ResultPanes
    ''' <summary>
    ''' Carries the hint text out to the host, which decides where to display it; raised both
    ''' directly from Enter handlers and from the delayed timer.
    ''' </summary>
    Public Event ShowHint(ByVal HintMsg As String)

    ''' <summary>
    ''' Section name under which every setting of this page is read and written, so InitOptions and
    ''' SaveOptions stay in step.
    ''' </summary>
    Private Const S_REG_KEY As String = "Solution Explorer"

    Public Sub InitOptions()
        Dim iHistoryPaneHeight As Integer
        Dim iHistoryMaxItems As Integer
        With g_oAppSettings_HKCU
            ' The stored value is converted to Integer; anything outside 2..20 falls back to 6,
            ' the same rule SaveOptions and the txtMax handlers apply.
            iHistoryPaneHeight = .GetSetting(S_REG_KEY, "HistoryPaneHeight", 6)
            If iHistoryPaneHeight < 2 Or iHistoryPaneHeight > 20 Then
                iHistoryPaneHeight = 6
            End If
            txtMax.Text = CStr(iHistoryPaneHeight)

            ' The stored value is converted to Boolean, so the default of 1 checks the first
            ' option; the second is set to the opposite to keep exactly one radio selected.
            optDClick1.Checked = .GetSetting(S_REG_KEY, "OpenWindow", 1)
            optDClick2.Checked = Not (optDClick1.Checked)

            iHistoryMaxItems = .GetSetting(S_REG_KEY, "HistoryMaxItems", 20)
            If iHistoryMaxItems < 2 Or iHistoryMaxItems > 100 Then
                iHistoryMaxItems = 20
            End If
            ' The item limit is raised to at least the visible height, e.g. height 10 with a
            ' stored limit of 5 shows 10.
            If iHistoryMaxItems < iHistoryPaneHeight Then
                iHistoryMaxItems = iHistoryPaneHeight
            End If
            txtMaxVisible.Text = iHistoryMaxItems

            ' ShowCEOnly is stored inverted: 1 leaves the box unchecked, matching the 0/1 swap
            ' when saving.
            chkBesidesCode.Checked = Not CBool(.GetSetting(S_REG_KEY, "ShowCEOnly", 1))
            chkShowWarning.Checked = .GetSetting(S_REG_KEY, "ShowWarningsCSI", 1)
            chkMarkOnlyOfCurrFile.Checked = .GetSetting(S_REG_KEY, "MarkOfCurrentFile", 1)
            chkOnDblClick.Checked = .GetSetting(S_REG_KEY, "AddToHistoryOnDblClick", 1)
            chkWbNs.Checked = .GetSetting(S_REG_KEY, "AddToHistoryFromWbNs", 1)
            chkOnResPane.Checked = .GetSetting(S_REG_KEY, "AddToHistoryFromResPane", 1)
            chkOnEdit.Checked = .GetSetting(S_REG_KEY, "AddToHistoryOnEdit", 1)
            chkOnView.Checked = .GetSetting(S_REG_KEY, "AddToHistoryOnView", 1)
            ' The height variable is reused here for the view time span, whose valid range is
            ' 3..30 with a default of 10.
            iHistoryPaneHeight = .GetSetting(S_REG_KEY, "CodeViewTimeSpan", 10)
            If iHistoryPaneHeight < 3 Or iHistoryPaneHeight > 30 Then
                iHistoryPaneHeight = 10
            End If
            txtOnView.Text = iHistoryPaneHeight.ToString

            ' Setting Checked in code does not raise Click, so the handler is called directly to
            ' enable or disable txtOnView to match the loaded state.
            Call chkOnView_Click(Nothing, Nothing)
        End With
    End Sub

    ''' <summary>
    ''' A box text that is not numeric, such as an empty box, counts as out of range and saves the
    ''' default.
    ''' </summary>
    Public Sub SaveOptions()
        Dim iHistoryPaneHeight As Integer
        Dim iHistoryMaxItems As Integer
        With g_oAppSettings_HKCU
            ' CInt rounds fractional text to even, so "6.5" saves 6 and "7.5" saves 8.
            If IsNumeric(txtMax.Text) Then iHistoryPaneHeight = CInt(txtMax.Text)
            If iHistoryPaneHeight < 2 Or iHistoryPaneHeight > 20 Then
                iHistoryPaneHeight = 6
            End If
            .SaveSetting(S_REG_KEY, "HistoryPaneHeight", CStr(iHistoryPaneHeight))
            If IsNumeric(txtMaxVisible.Text) Then iHistoryMaxItems = CInt(txtMaxVisible.Text)
            If iHistoryMaxItems < 2 Or iHistoryMaxItems > 100 Then
                iHistoryMaxItems = 20
            End If
            .SaveSetting(S_REG_KEY, "HistoryMaxItems", CStr(iHistoryMaxItems))

            ' Booleans are written as 1 or 0 so InitOptions can read them back with a numeric
            ' default.
            .SaveSetting(S_REG_KEY, "OpenWindow", IIf(optDClick1.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "ShowCEOnly", IIf(chkBesidesCode.Checked, 0, 1))
            .SaveSetting(S_REG_KEY, "ShowWarningsCSI", IIf(chkShowWarning.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "MarkOfCurrentFile", IIf(chkMarkOnlyOfCurrFile.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "AddToHistoryOnDblClick", IIf(chkOnDblClick.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "AddToHistoryFromWbNs", IIf(chkWbNs.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "AddToHistoryFromResPane", IIf(chkOnResPane.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "AddToHistoryOnEdit", IIf(chkOnEdit.Checked, 1, 0))
            .SaveSetting(S_REG_KEY, "AddToHistoryOnView", IIf(chkOnView.Checked, 1, 0))
            ' The explicit 0 sends non-numeric text below the minimum of 3, so the default 10 is
            ' saved.
            If IsNumeric(txtOnView.Text) Then iHistoryPaneHeight = CInt(txtOnView.Text) Else iHistoryPaneHeight = 0
            If iHistoryPaneHeight < 3 Or iHistoryPaneHeight > 30 Then
                iHistoryPaneHeight = 10
            End If
            .SaveSetting(S_REG_KEY, "CodeViewTimeSpan", CStr(iHistoryPaneHeight))
        End With
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "Show Hint"
    ''' <summary>
    ''' Focus shows the hint immediately, without the mouse delay; the other Enter handlers follow
    ''' the same pattern.
    ''' </summary>
    Private Sub txtMax_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMax.Enter
        RaiseEvent ShowHint(sHinttxtMax)
    End Sub

    Private Sub txtMaxVisible_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxVisible.Enter
        RaiseEvent ShowHint(sHinttxtMaxVisible)
    End Sub

    Private Sub optDClick1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDClick1.Enter
        RaiseEvent ShowHint(sHintoptDClick1)
    End Sub

    Private Sub optDClick2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDClick2.Enter
        RaiseEvent ShowHint(sHintoptDClick2)
    End Sub

    Private Sub chkBesidesCode_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBesidesCode.Enter
        RaiseEvent ShowHint(sHintchkBesidesCode)
    End Sub

    Private Sub chkShowWarning_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowWarning.Enter
        RaiseEvent ShowHint(sHintchkShowWarning)
    End Sub

    ''' <summary>
    ''' Corrects the box after the user leaves it, so out-of-range or non-numeric text is replaced
    ''' by 20 before saving. For example, "150" becomes "20", and "abc" leaves the value at 0, which
    ''' is also replaced. Text too large for Integer makes CInt throw; the Catch resets it the same
    ''' way.
    ''' </summary>
    Private Sub txtMaxVisible_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxVisible.Validated
        Dim iHistoryMaxItems As Integer
        Try
            If IsNumeric(txtMaxVisible.Text) Then
                iHistoryMaxItems = CInt(txtMaxVisible.Text)
            End If
        Catch
            txtMaxVisible.Text = "20"
            Exit Sub
        End Try
        If iHistoryMaxItems < 2 Or iHistoryMaxItems > 100 Then
            txtMaxVisible.Text = "20"
        End If
    End Sub

    ''' <summary>
    ''' Applies the same 2..20 check as txtMax_Validated, replacing bad text with "6" as soon as
    ''' focus leaves.
    ''' </summary>
    Private Sub txtMax_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMax.LostFocus
        Dim iHistoryPaneHeight As Integer
        Try
            If IsNumeric(txtMax.Text) Then
                iHistoryPaneHeight = CInt(txtMax.Text)
            End If
        Catch
            txtMax.Text = "6"
            Exit Sub
        End Try
        If iHistoryPaneHeight < 2 Or iHistoryPaneHeight > 20 Then
            txtMax.Text = "6"
        End If
    End Sub

    Private Sub txtMax_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMax.Validated
        Dim iHistoryPaneHeight As Integer
        Try
            If IsNumeric(txtMax.Text) Then
                iHistoryPaneHeight = CInt(txtMax.Text)
            End If
        Catch
            txtMax.Text = "6"
            Exit Sub
        End Try
        If iHistoryPaneHeight < 2 Or iHistoryPaneHeight > 20 Then
            txtMax.Text = "6"
        End If
    End Sub

#Region "Hint vars & functions"
    ''' <summary>
    ''' Created lazily by SetDelayedHint; SynchronizingObject makes Elapsed run on this control's UI
    ''' thread, so it can raise ShowHint safely for the form.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    ''' <summary>
    ''' Hint waiting for the timer; Nothing until the first SetDelayedHint call, which
    ''' ClearDescription makes during Load.
    ''' </summary>
    Private sDelayedHint As String
    Private sHinttxtMax As String, sHinttxtMaxVisible As String
    Private sHintoptDClick1 As String, sHintoptDClick2 As String, sHintchkBesidesCode As String
    Private sHintchkShowWarning As String, sHintchkOnDblClick As String, sHintchkOnResList As String
    Private sHintchkOnEdit As String, sHintchkOnView As String, sHintchkWbNs As String, sHintchkMarkOnly As String

    ''' <summary>
    ''' Must run before any Enter or MouseMove handler needs a hint, otherwise they pass Nothing;
    ''' Load calls it first.
    ''' </summary>
    Private Sub SetHintVariables()
        sHinttxtMax = "Enter the maximum number of visible History items."
        sHinttxtMaxVisible = "Enter the maximum number of History items to be mounted in pane."
        sHintoptDClick1 = "CodeSMART should open the code/designer window corresponding to double-clicked nodes in Navigation Helper panes."
        sHintoptDClick2 = "CodeSMART should select the correspondent Code Explorer items corresponding to double-clicked nodes in Navigation Helper panes."
        sHintchkBesidesCode = "Check this option if you want project items to also be added in the History pane."
        sHintchkShowWarning = "Check this option to be notified when projects' corresponding '*.csi' files are read-only and thus History and Workbench items cannot be saved."
        sHintchkOnDblClick = "With this option checked, double-clicked nodes in Code Explorer tree will be automatically added in the History pane."
        sHintchkOnResList = "With this option checked, double-clicked items in the CodeSMART result pane windows will be automatically added in the History pane."
        sHintchkOnEdit = "With this option checked, currently edited code elements will be automatically added in the History pane."
        sHintchkOnView = "With this option checked, currently viewed code elements will be automatically added in the History pane, if they are viewed a minimum time span."
        sHintchkWbNs = "With this option checked, double-clicked Workbench and Node Search items will be automatically added in the History pane."
        sHintchkMarkOnly = "With this option checked, CodeSMART will emphasize History items that are part of the currently active document window. All other elements will be displayed in grey color."
    End Sub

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
    ''' An empty hint makes the timer show the general instruction message instead of a setting's
    ''' text.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' The timer restarts only when the hint text changes or nothing has been queued yet, so moving
    ''' within one control does not keep postponing its hint. Stop followed by Start resets the
    ''' countdown, so the hint appears 500 ms after the last change. For example, Load calls with
    ''' (-1, -1) and an empty hint: nothing is queued yet, so "" is stored and the default message
    ''' follows half a second later.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint
            ' In this single-line If every colon-separated statement belongs to the Then part, so
            ' the interval and synchronizing object are set only once, when the timer is created.
            If oTmrDelayedHint Is Nothing Then oTmrDelayedHint = New System.Timers.Timer : oTmrDelayedHint.Interval = 500 : oTmrDelayedHint.SynchronizingObject = Me
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' Stopping first makes each start fire only once. The queued text is never Nothing here,
    ''' because it is assigned before the timer starts.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Private m_X As Integer  'The last horizontal mouse coordinate, used to decide when to change descriptions.
    Private m_Y As Integer  'The last vertical mouse coordinate, used to decide when to change descriptions.
    ''' <summary>
    ''' Tracks whether the mouse coordinates changed since the last call, updating the stored pair
    ''' as a side effect. Coordinates come from each control's own MouseEventArgs and are relative
    ''' to that control, so the same numbers on two controls count as no movement. The stored pair
    ''' starts at 0, 0.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        If X = -1 And Y = -1 Then
            'Use this to always force a change.
            'When the mouse leaves the control, we want to force a change
            'when the mouse re-enters the control, even if it is at
            'the same position as when it left.
            Return True
        End If

        If m_X = X And m_Y = Y Then
            'In this case no changes are necessary since the new coordinates
            'are where the mouse currently is.
            Return False
        Else
            'There is a need to update to reflect new coordinates and therefore
            'it is also necessary to update the stored coordinates.
            m_X = X
            m_Y = Y
            Return True
        End If

    End Function

#End Region

    ''' <summary>
    ''' Each control is placed at the right edge of the one before it, so the order of these lines
    ''' matters: e.g. chkOnView at Left 10 and Width 150 puts txtOnView at 160, and lblOnView after
    ''' that. txtMax is placed last because it depends on lblMax, which depends on txtMaxVisible.
    ''' </summary>
    Private Sub ctlPane_SolutionExplorer_ResultPanes_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        txtOnView.Left = chkOnView.Left + chkOnView.Width
        lblOnView.Left = txtOnView.Left + txtOnView.Width
        txtMaxVisible.Left = lblNumberOf.Left + lblNumberOf.Width
        lblMax.Left = txtMaxVisible.Left + txtMaxVisible.Width
        txtMax.Left = lblMax.Left + lblMax.Width
    End Sub

    ''' <summary>
    ''' Pointing at the page background rather than a setting queues an empty hint, which brings
    ''' back the general message.
    ''' </summary>
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Errors are ignored so a failure while preparing hints does not stop the page from
        ' loading.
        On Error Resume Next
        SetHintVariables()
        ' Passing -1, -1 forces a change without touching the stored coordinates, so the default
        ' message appears after load.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Stopping and releasing the timer keeps Elapsed from firing against a disposed control.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub chkOnDblClick_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOnDblClick.Enter
        RaiseEvent ShowHint(sHintchkOnDblClick)
    End Sub
    Private Sub chkOnDblClick_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkOnDblClick.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkOnDblClick)
    End Sub

    Private Sub chkOnEdit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOnEdit.Enter
        RaiseEvent ShowHint(sHintchkOnEdit)
    End Sub
    Private Sub chkOnEdit_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkOnEdit.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkOnEdit)
    End Sub

    Private Sub chkOnResPane_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOnResPane.Enter
        RaiseEvent ShowHint(sHintchkOnResList)
    End Sub
    Private Sub chkOnResPane_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkOnResPane.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkOnResList)
    End Sub

    ''' <summary>
    ''' The time-span box is editable only while viewing adds to History. InitOptions also calls
    ''' this with Nothing arguments, which it never reads.
    ''' </summary>
    Private Sub chkOnView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOnView.Click
        txtOnView.Enabled = chkOnView.Checked
    End Sub
    ''' <summary>
    ''' Handles both the check box and its time-span box, so either one shows the same hint.
    ''' </summary>
    Private Sub chkOnView_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOnView.Enter, chkOnView.Enter
        RaiseEvent ShowHint(sHintchkOnView)
    End Sub
    Private Sub chkOnView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtOnView.MouseMove, chkOnView.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkOnView)
    End Sub

    Private Sub chkWbNs_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkWbNs.Enter
        RaiseEvent ShowHint(sHintchkWbNs)
    End Sub
    Private Sub chkWbNs_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkWbNs.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkWbNs)
    End Sub

    Private Sub chkMarkOnlyOfCurrFile_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMarkOnlyOfCurrFile.Enter
        RaiseEvent ShowHint(sHintchkMarkOnly)
    End Sub
    Private Sub chkMarkOnlyOfCurrFile_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkMarkOnlyOfCurrFile.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkMarkOnly)
    End Sub
#End Region

End Class
