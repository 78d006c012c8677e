' Loads and saves one checkbox option in the current-user settings store under the Spelling key.
' It also sends a description of the hovered or focused option to whoever handles ShowHint. Mouse
' movement over the checkbox or over the pane goes through SetDelayedHint, which records the hint
' text and restarts a 500 ms timer only when that text changes. When the timer fires, it raises
' the hint once, or a generic prompt if the text is empty.
Imports DraraRen.GlobalEnums.enumHint
Imports DraraRen.GlobalEnums

Friend Class ctlPane_SP_Settings
    Public Event ShowHint(HintMsg As String)

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

#Region "MEMBERS"

    'registry key used to store the options
    Private Const S_REG_KEY = "Spelling"

#End Region

#Region "OPTIONS CODE"

    Public Sub InitOptions()
        ' A missing value defaults to 1, and any nonzero stored number converts to a checked box.
        Me.chkDblClick.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "SuggestOnDblClick", 1))
    End Sub

    Public Sub SaveOptions()
        ' Stored as 1 or 0 so that InitOptions can read it back through CInt.
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "SuggestOnDblClick", IIf(Me.chkDblClick.Checked, 1, 0))
    End Sub

#End Region

#Region "HINT FOR THE USER"
    Private Sub chkDblClick_Enter(sender As Object, e As EventArgs) Handles chkDblClick.Enter
        ' Focus shows the hint at once, without the timer delay used for mouse movement.
        RaiseEvent ShowHint(sHintchkDblClick)
    End Sub

    'timer used to show the event hint for the user
    WithEvents oTmrDelayedHint As System.Timers.Timer

    'the hint to be displayed for the user
    Dim sDelayedHint As String

    'options hints for the user
    Dim sHintchkDblClick As String

    Private Sub SetHintVariables()
        'options hints for the user
        sHintchkDblClick = "Use this option in order to configure how should a double-click be handled in the spelling checker result list."
    End Sub

    Private Sub chkDblClick_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles chkDblClick.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkDblClick)
    End Sub

    Private Sub ClearDescription(X As Integer, Y As Integer)
        ' With no hint text, the timer ends up showing the generic prompt.
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(X As Integer, Y As Integer, Optional sHint As String = "")
        'set the delayed hint text
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            If Not String.Equals(sHint, sDelayedHint) Then
                'set the delayed hint
                sDelayedHint = sHint

                ' The timer is created on first use, and its 500 ms interval is the hover delay
                ' before a hint appears.
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New System.Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    oTmrDelayedHint.SynchronizingObject = Me
                End If

                ' Stopping before starting resets the countdown, so rapid text changes raise only
                ' the last one.
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Elapsed runs on the pane's thread (the timer's SynchronizingObject), so ShowHint handlers
    ''' run on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        ' Stopping here makes each start raise ShowHint only once.
        oTmrDelayedHint.Stop()

        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Dim v_iMouseMoveGridX As Int32
    Dim v_iMouseMoveGridY As Int32

    Private Function ShowDescription(Optional X As Int32 = -1, Optional Y As Int32 = -1) As Boolean
        ' The pair -1, -1 always counts as a new position and is not stored.
        If X = -1 And Y = -1 Then
            Return True
        Else
            If v_iMouseMoveGridX = X And v_iMouseMoveGridY = Y Then
                Return False
            Else
                v_iMouseMoveGridX = X
                v_iMouseMoveGridY = Y
                Return True
            End If
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        On Error Resume Next

        'initialize the hint variables
        SetHintVariables()

        ' sDelayedHint is still Nothing here, so the empty hint differs from it and starts the
        ' timer, and the generic prompt appears 500 ms after load.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Disposing the timer keeps Elapsed from firing on a disposed pane, and clearing the field
        ' lets a later hint create a fresh timer.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
#End Region

End Class
