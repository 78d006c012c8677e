' Options pane whose one button opens the comment template customization dialog, and which sends
' short help texts to its host through the ShowHint event. Mouse moves over the button or the pane
' go to SetDelayedHint. It stores the pending hint and restarts a 500 ms timer only when that hint
' changes. The timer's Elapsed handler then raises ShowHint once. Me_Load must fill the hint
' strings before any hint is shown.
Imports SyvoRix.CodeSMART10.Globals

Friend Class ctlPane_CommentingTools_StandardComments

#Region "EVENTS"

    Public Event CustomizeCommentTemplates()
    Public Event ShowHint(ByVal HintMsg As String)

#End Region

#Region "INTERFACE"

    Public Sub InitOptions()

        Dim oAppSettings_HKCU As DraraRen.CAppSettings = g_oAppSettings_HKCU

    End Sub

    Public Sub SaveOptions()

        Dim oAppSettings_HKCU As DraraRen.CAppSettings = g_oAppSettings_HKCU

    End Sub

#End Region

#Region "COMMENTS WORKLEADER"

    Private Sub WLCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WLCommand.Click
        Dim oComments As LordeRiaCommentsNet10.CComments = Nothing

        Try
            ' A new CComments object is built for each click and shut down in Finally, whether
            ' CustomizeTemplates finished or threw.
            oComments = New LordeRiaCommentsNet10.CComments

            '~~~~~~~~~~~~~~~~~~~~~~~~~~~
            oComments.Init(g_dteMain, _
                           g_addinMain, _
                           g_oAppSettings_HKCU, _
                           g_oAppSettings_HKLM, _
                           g_oDbServer.gDbCode, _
                           g_oDbServer.gDbTeam, _
                           g_oWorkspace)
            '~~~~~~~~~~~~~~~~~~~~~~~~~~~

            oComments.CustomizeTemplates()

        Catch exCookedToDeath As Exception
            ' A failure in Init or in the dialog is reported to the user here and does not reach
            ' the options host.
            Utils.ExceptionMessage("Exception while opening the Customize Comment Templates dialog.", exCookedToDeath)
        Finally
            If oComments IsNot Nothing Then oComments.Shutdown()
            oComments = Nothing
        End Try

    End Sub

    Private Sub WLCommand_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles WLCommand.Enter
        ' When focus arrives by keyboard, the button hint is shown at once, without the 500 ms
        ' delay used for mouse moves.
        RaiseEvent ShowHint(sHintWLCommand)
    End Sub

#End Region

#Region "ON SCREEN HINTS"

    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Dim sDelayedHint As String

    Dim sHintWLCommand As String

    Private Sub WLCommand_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WLCommand.MouseMove
        SetDelayedHint(e.X, e.Y, sHintWLCommand)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y, "")
    End Sub

    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' Or, unlike OrElse, always calls ShowDescription, so the position is recorded even when
        ' only the hint changed. Moving within the button keeps the same hint, so a pending timer
        ' is not restarted.
        If ShowDescription(X, Y) Or Not String.Equals(sHint, sDelayedHint) Then
            '--- the mouse really moved to new contol/position/label, or the hint changed
            If Not String.Equals(sHint, sDelayedHint) Then
                sDelayedHint = sHint
                If (oTmrDelayedHint Is Nothing) Then
                    oTmrDelayedHint = New System.Timers.Timer
                    oTmrDelayedHint.Interval = 500.0#
                    ' SynchronizingObject makes Elapsed run on the control's UI thread, so
                    ' ShowHint handlers can touch controls.
                    oTmrDelayedHint.SynchronizingObject = Me
                End If
                ' Stop before Start resets the countdown to a full 500 ms.
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        ' On Error Resume Next

        oTmrDelayedHint.Stop()
        ' The timer was stopped above, so each restart gives exactly one ShowHint. An empty hint,
        ' set by moves over the pane or by Load, shows the default prompt.
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If

    End Sub

    ''' <summary>
    ''' (-1, -1) returns True without being stored. For any other point, moves to (5, 7) and then
    ''' (5, 7) again give True, then False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean

        If X = -1 And Y = -1 Then
            ShowDescription = True
        ElseIf (x_ShowDescription = X And y_ShowDescription = Y) Then
            ShowDescription = False
        Else
            x_ShowDescription = X
            y_ShowDescription = Y

            ShowDescription = True
        End If

    End Function

    ''' <summary>
    ''' Last mouse position stored by ShowDescription; both values start at zero.
    ''' </summary>
    Private x_ShowDescription As Integer
    Private y_ShowDescription As Integer

#End Region

#Region "HELPER FUNCTIONS"

    Private Sub SetHintVariables()

        sHintWLCommand = "Click on this button to activate the 'Regular Comment Templates Manager'."

    End Sub

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        ClearDescription(e.X, e.Y)

    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' On Error Resume Next

        SetHintVariables()
        ' SetHintVariables runs first because the WLCommand handlers read sHintWLCommand.
        ' sDelayedHint starts as Nothing, which is not equal to "". So this call starts the timer,
        ' and the default prompt appears after 500 ms.
        ClearDescription(-1, -1)

    End Sub

    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Stopping and disposing the timer ensures that no pending countdown raises ShowHint after
        ' the pane is gone.
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

#End Region

End Class
