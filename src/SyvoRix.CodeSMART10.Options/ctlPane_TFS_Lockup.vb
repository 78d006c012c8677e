' Reads and writes the CreateDummyForTFS flag under the Settings key of the current-user store,
' and reports option descriptions through ShowHint. Hovering over the checkbox or the pane routes
' to SetDelayedHint, which keeps the current hint text and restarts a half-second timer only when
' that text changes. The timer's handler then raises the text once, or a generic prompt for empty
' text. SetHintVariables must run in Load before any hint is requested.
Imports DraraRen.GlobalEnums.enumHint
Imports DraraRen.GlobalEnums

Friend Class ctlPane_TFS_Lockup
    Public Event ShowHint(HintMsg As String)

#Region "MEMBERS"

    'registry key used to store the options
    Private Const S_REG_KEY = "Settings"

#End Region

#Region "OPTIONS CODE"

    Public Sub InitOptions()
        ' With no stored value, the default 1 leaves the box checked, and any nonzero number reads
        ' as checked.
        Me.chkEnableTFS.Checked = CInt(g_oAppSettings_HKCU.GetSetting(S_REG_KEY, "CreateDummyForTFS", 1))
    End Sub

    Public Sub SaveOptions()
        g_oAppSettings_HKCU.SaveSetting(S_REG_KEY, "CreateDummyForTFS", IIf(Me.chkEnableTFS.Checked, 1, 0))
    End Sub

#End Region

#Region "HINT FOR THE USER"
    Private Sub chkEnableTFS_Enter(sender As Object, e As EventArgs) Handles chkEnableTFS.Enter
        ' Keyboard focus raises the hint immediately rather than after the hover delay.
        RaiseEvent ShowHint(sHintchkEnableTFS)
    End Sub

    'timer used to show the event hint for the user
    WithEvents oTmrDelayedHint As System.Timers.Timer

    'the hint to be displayed for the user
    Dim sDelayedHint As String

    'options hints for the user
    Dim sHintchkEnableTFS As String

    Private Sub SetHintVariables()
        'options hints for the user
        sHintchkEnableTFS = "Check this option if you want CodeSMART to prevents Team Foundation Server SCC operation lockups."
    End Sub

    Private Sub chkEnableTFS_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles chkEnableTFS.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableTFS)
    End Sub

    Private Sub ClearDescription(X As Integer, Y As Integer)
        ' Passing no hint text leads to the generic prompt once the timer elapses.
        SetDelayedHint(X, Y)
    End Sub

    Private Sub SetDelayedHint(X As Integer, Y As Integer, Optional sHint As String = "")
        'set the delayed hint text
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            If Not String.Equals(sHint, sDelayedHint) Then
                'set the delayed hint
                sDelayedHint = sHint

                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New System.Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    oTmrDelayedHint.SynchronizingObject = Me
                End If

                ' Restarting resets the countdown, so when the pointer crosses quickly from the
                ' checkbox to the pane, only the last text is raised.
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' With the pane as SynchronizingObject this runs on the UI thread, so ShowHint is raised on
    ''' the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next

        ' Without this stop, the timer would keep firing every 500 ms.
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
        ' The pair -1, -1 is treated as always new and leaves the stored position unchanged.
        If X = -1 And Y = -1 Then
            Return True
        Else
            ' For example, two moves at 10, 4 return True and then False.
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

        ' The first call compares the empty hint with a still-Nothing sDelayedHint, and since they
        ' differ, the prompt shows half a second after load.
        ClearDescription(-1, -1)
    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Stops and releases the timer with the pane, and a later hint would build a new one.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub
#End Region

End Class
