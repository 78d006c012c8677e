' Loads four designer-helper check boxes from the per-user settings store, writes them back as 1
' or 0, and tells the host which help text to show through the ShowHint event. Focus entering a
' check box raises ShowHint at once. Mouse movement over a check box or over the pane goes through
' SetDelayedHint instead, which records the pending text and restarts a half-second timer whose
' Elapsed handler raises ShowHint. ShowDescription remembers the last pointer position so repeated
' moves at one point do not restart the countdown.
Imports SolvaRen
Friend Class ctlPane_DesignerTools_Assistant
    ''' <summary>
    ''' Created on the first SetDelayedHint call rather than here, and disposed and cleared in
    ''' Me_Disposed.
    ''' </summary>
    Private WithEvents oTmrDelayedHint As System.Timers.Timer

    Public Event ShowHint(ByVal HintMsg As String)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub InitOptions()
        With g_oAppSettings_HKCU
            ' The default of 1 leaves a box checked when no value is stored, and any nonzero
            ' stored number also converts to True.
            chkEnableSizer.Checked = .GetSetting("Designer Tools\Helpers", "EnableSizer", 1)
            chkEnableFineMover.Checked = .GetSetting("Designer Tools\Helpers", "EnableMover", 1)
            chkEnableFastMover.Checked = .GetSetting("Designer Tools\Helpers", "EnableFastMover", 1)
            chkEnableCoord.Checked = .GetSetting("Designer Tools\Helpers", "EnableCoordinates", 1)
        End With
    End Sub
    Public Sub SaveOptions()
        With g_oAppSettings_HKCU
            ' Stored as 1 or 0 so that InitOptions reads back the same numeric form it uses as its
            ' default.
            .SaveSetting("Designer Tools\Helpers", "EnableSizer", IIf(chkEnableSizer.Checked, 1, 0))
            .SaveSetting("Designer Tools\Helpers", "EnableMover", IIf(chkEnableFineMover.Checked, 1, 0))
            .SaveSetting("Designer Tools\Helpers", "EnableFastMover", IIf(chkEnableFastMover.Checked, 1, 0))
            .SaveSetting("Designer Tools\Helpers", "EnableCoordinates", IIf(chkEnableCoord.Checked, 1, 0))
        End With
    End Sub
    Private Sub chkEnableSizer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableSizer.Enter
        ' A hint caused by keyboard focus is raised immediately and does not wait for the timer.
        RaiseEvent ShowHint(sHintchkEnableSizer)
    End Sub
    Private Sub chkEnableCoord_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableCoord.Enter
        RaiseEvent ShowHint(sHintchkEnableCoord)
    End Sub
    Private Sub chkEnableFastMover_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableFastMover.Enter
        RaiseEvent ShowHint(sHintchkEnableFastMover)
    End Sub
    Private Sub chkEnableFineMover_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableFineMover.Enter
        RaiseEvent ShowHint(sHintchkEnableFineMover)
    End Sub

    Private Sub chkEnableCoord_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEnableCoord.CheckedChanged
        With chkEnableCoord
            ' Exactly one of the two pictures is visible, following the check state.
            picDH_ON.Visible = .Checked
            picDH_OFF.Visible = Not .Checked
        End With
    End Sub

    Private sHintchkEnableSizer As String
    Private sHintchkEnableCoord As String
    Private sHintchkEnableFastMover As String
    Private sHintchkEnableFineMover As String
    ''' <summary>
    ''' Runs from Me_Load, and the hint fields stay Nothing until then.
    ''' </summary>
    Private Sub SetHintVariables()
        sHintchkEnableSizer = "Check to increase/decrease the selected control(s) size one pixel at a time by pressing Shift+Arrow keyboard combinations."
        sHintchkEnableCoord = "Check this to display the selected control's name, position and size properties on the VS.NET status bar."
        sHintchkEnableFastMover = "Check to move the selected control(s) 8 (eight) pixels at a time by pressing Ctrl+Shift+Arrow keyboard combinations."
        sHintchkEnableFineMover = "Check to move the selected control(s) one pixel at a time by pressing Ctrl+Arrow keyboard combinations."
    End Sub

    Private sDelayedHint As String
#Region " DelayedHints "
    Private Sub chkEnableSizer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableSizer.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableSizer)
    End Sub
    Private Sub chkEnableCoord_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableCoord.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableCoord)
    End Sub
    Private Sub chkEnableFastMover_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableFastMover.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableFastMover)
    End Sub
    Private Sub chkEnableFineMover_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkEnableFineMover.MouseMove
        SetDelayedHint(e.X, e.Y, sHintchkEnableFineMover)
    End Sub
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Example: a second MouseMove at (10,5) over the sizer box, with the sizer text already
        ' pending, returns here without touching the timer.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub
        ' In VB a Nothing string compares equal to "", so the Is Nothing test is what lets the
        ' first ClearDescription call from Me_Load store "" and start the timer. If only the
        ' position changed, the pending countdown keeps running.
        If sHint <> sDelayedHint OrElse sDelayedHint Is Nothing Then
            sDelayedHint = sHint
            If oTmrDelayedHint Is Nothing Then
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500
                oTmrDelayedHint.SynchronizingObject = Me
            End If
            'Start it
            oTmrDelayedHint.Stop()
            ' Stopping before starting makes the full 500 ms count from this latest change, so
            ' only the last hint chosen within half a second is shown.
            oTmrDelayedHint.Start()
        End If
    End Sub

    ''' <summary>
    ''' The timer's SynchronizingObject is the pane, so this handler and the ShowHint it raises run
    ''' on the UI thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        'Display a hint or a description when the timer has elapsed
        On Error Resume Next
        ' Stopping here makes the timer fire once per change instead of repeating every 500 ms.
        oTmrDelayedHint.Stop()
        Dim sMsg As String
        ' An empty pending hint comes from ClearDescription, which is called on load or when the
        ' pointer moves over the pane background.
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
            ' The -1,-1 pair from Me_Load always counts as new and is not stored, so the previous
            ' coordinates stay in place for the next comparison.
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
        ' Moving over the pane itself queues the empty hint, so the general prompt returns after
        ' the delay.
        ClearDescription(e.X, e.Y)
    End Sub
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ' The timer exists only after the first SetDelayedHint call. Setting the field to Nothing
        ' also detaches the WithEvents Elapsed handler.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ' Starts the first countdown, so the general prompt appears half a second after the pane
        ' loads.
        ClearDescription(-1, -1)
    End Sub
#End Region

End Class
