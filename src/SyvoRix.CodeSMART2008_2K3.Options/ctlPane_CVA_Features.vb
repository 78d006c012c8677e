''' <summary>
''' Edits three Code View Assistant options: current-line highlighting, a vertical guide bar, and
''' the guide's column. InitOptions loads them from per-user settings with defaults of on, on and
''' 80, and SaveOptions writes them back. The Leave handler of the column box forces its text to a
''' whole number from 20 to 400. Help text reaches the host through ShowHint, raised at once on
''' focus. On mouse movement it is raised after a 500 ms timer that SetDelayedHint restarts only
''' when the hovered control's hint text changes. An empty hint yields the general guidance.
''' </summary>
Friend Class ctlPane_CVA_Features


#Region "Decs"
    ''' <summary>
    ''' The availability pane uses the same key, so all Code View Assistant values share one
    ''' settings section.
    ''' </summary>
    Private Const S_REG_KEY As String = "Code View Assistant"

    ''' <summary>
    ''' Hint waiting on the timer. It stays Nothing until the first SetDelayedHint call from
    ''' Me_Load.
    ''' </summary>
    Private sDelayedHint As String
    Private sHintchkHighlight As String
    Private sHintchkShowBar As String
    Private sHinttxtRight As String
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub


#Region "IPane Interface Implementation"
    Public Event ShowHint(ByVal HintMsg As String)


#Region "Delayed Hint"
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
#End Region

    Public Sub InitOptions()
        ' Missing values default to 1, so both checkboxes start checked. Any nonzero stored value
        ' counts as checked.
        chkHighlight.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Highlight", 1)) <> 0
        chkShowBar.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "ShowBar", 1)) <> 0
        ' The column defaults to 80 and is shown as text.
        txtRight.Text = CStr(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "RightIndicatorColumn", 80))

    End Sub

    Public Sub SaveOptions()
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Highlight", IIf(chkHighlight.Checked, 1, 0))
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "ShowBar", IIf(chkShowBar.Checked, 1, 0))
        ' The column is saved as the box's text. txtRight_Leave is what keeps that text numeric
        ' and within 20 to 400.
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "RightIndicatorColumn", txtRight.Text)

    End Sub



#End Region

    Private Sub chkHighlight_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHighlight.Enter
        RaiseEvent ShowHint(sHintchkHighlight)
    End Sub

    Private Sub chkShowBar_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowBar.Enter
        RaiseEvent ShowHint(sHintchkShowBar)
    End Sub

    Private Sub txtRight_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRight.Enter
        RaiseEvent ShowHint(sHinttxtRight)
        'Select all text for auto-overwrite upon entry.
        txtRight.SelectAll()
    End Sub

    Private Sub txtRight_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRight.Leave
        Dim iRightMargin As Integer

        Try
            ' CInt throws on non-numeric text such as "abc", and the Catch falls back to 80.
            iRightMargin = CInt(txtRight.Text)
            ' Values outside 20 to 400 reset to 80. For example, "500" becomes 80, while "100"
            ' stays 100.
            If iRightMargin < 20 Or iRightMargin > 400 Then iRightMargin = 80
        Catch
            iRightMargin = 80
        Finally
            ' Finally writes back the normalized number in every case, so the box never keeps
            ' rejected text.
            txtRight.Text = iRightMargin.ToString
        End Try
    End Sub

    Private Sub SetHintVariables()
        sHintchkHighlight = "Check this option in order for the current code editor line to be highlighted."
        sHintchkShowBar = "Check this to display a vertical line in the code editor window, " & _
            "which can be used to visualize a virtual maximum line length."
        sHinttxtRight = "Enter here the code editor column at which the right hand " & _
            "indicator should be shown."
    End Sub

    Private Sub chkHighlight_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkHighlight.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkHighlight)
    End Sub

    Private Sub chkShowBar_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkShowBar.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkShowBar)
    End Sub

    Private Sub txtRight_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtRight.MouseMove
        SetDelayedHint(e.X, e.Y, sHinttxtRight)
    End Sub

#Region "Displaying Help"
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        'If indicated that a hint needn't be set, then just exit.
        If ShowDescription(X, Y) = False AndAlso sHint = sDelayedHint Then Exit Sub

        ' Only a change of hint text restarts the timer. On load, "" equals Nothing in VB string
        ' comparison, so the Is Nothing test is what starts the first countdown.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            ' Stop followed by Start restarts the full 500 ms wait. Moving quickly from
            ' chkHighlight to chkShowBar therefore shows only the chkShowBar hint.
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The timer's SynchronizingObject is the pane, so this runs on the pane's UI
    ''' thread. Stopping makes each hint fire once.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, _
        ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next
        ' Errors in this handler are ignored by On Error Resume Next instead of escaping from the
        ' timer event.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        Static lastY As Integer
        Static lastX As Integer

        ' Me_Load's (-1, -1) call returns True without recording a position.
        If X = -1 And Y = -1 Then
            ShowDescription = True
            Exit Function
        End If

        ' lastX and lastY are Static, kept per pane and starting at 0. An unchanged position
        ' returns False, so SetDelayedHint can skip repeated mouse events that carry the same
        ' hint.
        If lastX = X And lastY = Y Then
            ShowDescription = False
        Else
            lastX = X
            lastY = Y
            ShowDescription = True
        End If

    End Function

#End Region

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Moving over the pane's empty area queues an empty hint, and the general guidance appears
        ' after the delay.
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' Releasing the timer here keeps Elapsed from raising hints after the pane is gone.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' Hint texts must be set before any hint can be raised, and ClearDescription(-1, -1) then
        ' queues the initial general guidance.
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

End Class
