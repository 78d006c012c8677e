''' <summary>
''' A settings pane with one check box that loads and saves a single Enable flag through
''' g_oAppSettings_HKCU and shows hint text through the ShowHint event. Focusing the check box
''' raises its hint at once. Mouse movement over the box or the pane goes through SetDelayedHint,
''' which restarts a 500 ms timer only when the pending hint changes. When the timer fires it raises
''' that hint, or a generic prompt if the hint is empty. ShowDescription keeps the last mouse
''' position in the X and Y fields.
''' </summary>
Friend Class ctlPane_DesignerTools_NewControl
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

#Region "Class"
    Private Const S_REG_KEY As String = "Designer Tools\NewControlSpy"
#End Region

#Region "Init"
    Event ShowHint(ByVal HintMsg As String)

    Public Sub InitOptions()
        ' A missing value defaults to 1, so the box starts checked, and any nonzero stored number
        ' converts to True.
        chkEnable.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "Enable", 1))
    End Sub

    Public Sub SaveOptions()
        ' The flag is written as 1 or 0, which InitOptions reads back.
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "Enable", IIf(chkEnable.Checked, 1, 0))
    End Sub

#End Region

#Region " MouseEnter / MouseMove "
    ' ******************************************************
    ' chkEnable_Enter	|
    ' ******************************************************
    '
    '***
    Private Sub chkEnable_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnable.Enter
        ' Focus raises the hint at once, without the 500 ms delay used for mouse moves.
        RaiseEvent ShowHint(sHintchkEnable)
    End Sub

#End Region

#Region "Hints"
    ' ******************************************************
    ' SetHintVariables	|
    ' ******************************************************
    '
    '***
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Dim sDelayedHint As String
    Dim sHintchkEnable As String

    Private Sub SetHintVariables()
        sHintchkEnable = "Check this option if you want to be asked for the 'Name' and 'Text' properties whenever a new control is created."
    End Sub


    Private Sub chkEnable_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnable.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnable)
    End Sub

    ' ******************************************************
    ' ClearDescription	|
    ' ******************************************************
    '
    '***
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ' ******************************************************
    ' SetDelayedHint	|
    ' ******************************************************
    '
    '***
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' ShowDescription always runs first here, because it also records the new mouse position.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then
            Exit Sub
        End If

        ' Only a change of hint restarts the timer, so moving across chkEnable keeps
        ' sHintchkEnable pending and does not push the countdown back on every move.
        If String.Equals(sHint, sDelayedHint) Then Exit Sub
        sDelayedHint = sHint

        If Me.oTmrDelayedHint Is Nothing Then
            ' The timer is created on first use, and SynchronizingObject = Me makes Elapsed run on
            ' the control's UI thread.
            Me.oTmrDelayedHint = New System.Timers.Timer
            Me.oTmrDelayedHint.Interval = 500
            Me.oTmrDelayedHint.SynchronizingObject = Me
        End If

        ' Stopping and then starting restarts the full 500 ms countdown.
        Me.oTmrDelayedHint.Stop()
        Me.oTmrDelayedHint.Start()
    End Sub


    ' ******************************************************
    ' oTmrDelayedHint_Elapsed	|
    ' ******************************************************
    '
    '***
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed

        On Error Resume Next
        ' Stopping makes the timer fire once per pending hint.
        Me.oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            ' An empty hint, as set by ClearDescription, shows the generic prompt.
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Dim X As Integer
    Dim Y As Integer

    ''' <summary>
    ''' (-1,-1) always returns True without storing anything, the last stored point returns False,
    ''' and any other point is stored and returns True. The stored fields start at 0.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf Me.X = X And Me.Y = Y Then
            ShowDescription = False
        Else
            Me.X = X
            Me.Y = Y
            ShowDescription = True
        End If
    End Function

#End Region

    Private Sub Me_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' The hint text must be set before any hint can be raised.
        SetHintVariables()
        ' The pending hint starts unset, so the empty hint counts as a change and the generic
        ' prompt appears 500 ms after load.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If Me.oTmrDelayedHint IsNot Nothing Then
            ' This releases the timer that SetDelayedHint created, if one was created.
            Me.oTmrDelayedHint.Dispose()
            Me.oTmrDelayedHint = Nothing
        End If
    End Sub
End Class
