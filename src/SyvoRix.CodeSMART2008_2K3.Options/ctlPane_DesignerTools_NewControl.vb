Imports SolvaRen

''' <summary>
''' Options pane for the New Control Spy setting. It raises ShowHint with the text the host should
''' display.
''' </summary>
Friend Class ctlPane_DesignerTools_NewControl
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Public Event ShowHint(ByVal HintMsg As String)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Const S_REG_KEY As String = "Designer Tools\NewControlSpy"

    Public Sub InitOptions()
        ' With no stored value the default 1 leaves the box checked. Any nonzero stored value
        ' checks it.
        chkEnable.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Enable", 1))
    End Sub

    Public Sub SaveOptions()
        ' Stored as 1 or 0 under the same key and value name that InitOptions reads.
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Enable", IIf(chkEnable.Checked, 1, 0))
    End Sub

    Private Sub chkEnable_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnable.Enter
        RaiseEvent ShowHint(sHintchkEnable)
    End Sub

    Private sHintchkEnable As String
    Private Sub SetHintVariables()
        sHintchkEnable = "Check this option if you want to be asked for the 'Name' and 'Text' properties whenever a new control is created."
    End Sub

    Private sDelayedHint As String
#Region " DelayedHints "
    Private Sub chkEnable_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnable.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnable)
    End Sub
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Repeated MouseMove events at unchanged coordinates with an unchanged hint return here, so
        ' the countdown is not restarted.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            'Start it
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        'Display a hint or a description when the timer has elapsed
        On Error Resume Next
        ' The timer repeats by default; stopping it here makes each start show one hint.
        oTmrDelayedHint.Stop()
        Dim sMsg As String
        If sDelayedHint.Length > 0 Then
            sMsg = sDelayedHint
        Else
            sMsg = "Select or move your mouse over a setting to see a quick explanation here."
        End If
        RaiseEvent ShowHint(sMsg)
    End Sub

    Private iPrevDescriptionX, iPrevDescriptionY As Integer
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        'This one makes sure that the hint appear only ONCE at a time.
        'We support Mouse_Move for Description Displaying, and we do not want the
        'product to flicker everytime the mouse moves. So make sure the description
        'appears once...
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf iPrevDescriptionX = X And iPrevDescriptionY = Y Then
            ShowDescription = False
        Else
            iPrevDescriptionX = X
            iPrevDescriptionY = Y
            ShowDescription = True
        End If
    End Function
    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' An empty hint shows the general prompt once the delay elapses.
        ClearDescription(e.X, e.Y)
    End Sub
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
#End Region

End Class
