''' <summary>
''' Options pane whose only active part is a button that opens the comment template customization
''' dialog of a separate commenting component. InitOptions and SaveOptions hold empty With blocks,
''' so the pane reads and writes no settings. Hints reach the host through ShowHint, either at once
''' on focus or through the same 500 ms timer scheme used by the text suggestion pane. The timer is
''' released when the pane is disposed.
''' </summary>
Friend Class ctlPane_CommentingTools_StandardComments
    Inherits System.Windows.Forms.UserControl

#Region " Event Handlers "
    Public Event CustomizeCommentTemplates()
    Public Event ShowHint(ByVal HintMsg As String)
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

#Region " Class Methods "

    Public Sub InitOptions()
        With g_oAppSettings_HKCU
        End With

    End Sub

    Public Sub SaveOptions()
        With g_oAppSettings_HKCU
        End With

    End Sub
#End Region

#Region " Control Events "

    ''' <summary>
    ''' The component is built and initialized with the host environment, add-in, both settings
    ''' stores, the two database handles and the workspace before CustomizeTemplates runs; any
    ''' exception is reported through ExceptionMessage and does not reach the options dialog.
    ''' </summary>
    Private Sub WLCommand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WLCommand.Click
        ' Activate the comment customization dialog in the Commenting library.

        Dim oComments As AxCsCommentsNet2K5.CComments = Nothing

        Try
            oComments = New AxCsCommentsNet2K5.CComments

            oComments.Init( _
                    g_dteMain, g_addinMain, g_oAppSettings_HKCU, _
                    g_oAppSettings_HKLM, g_oDbServer.gDbCode, _
                    g_oDbServer.gDbTeam, g_oWorkspace)

            oComments.CustomizeTemplates()

        Catch ex As Exception
            Globals.Utils.ExceptionMessage( _
                 "Exception while opening the Customize Comment " & _
                 "Templates dialog.", ex)

        Finally
            ' Shutdown runs whether the dialog opened or Init or CustomizeTemplates threw, but
            ' only when an instance was created.
            If oComments IsNot Nothing Then oComments.Shutdown()
            oComments = Nothing
        End Try
    End Sub
#End Region

#Region " Hint Display Stuff "
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Private sDelayedHint As String
    Private sHintWLCommand As String

    Private Sub SetHintVariables()
        ' Fill hint variable with text which should appear in the status bar at the 
        ' bottom of the CodeSMART options control.

        sHintWLCommand = "Click on this button to activate the " & _
            "'Regular Comment Templates Manager'."

    End Sub

    ''' <summary>
    ''' Focus shows the hint at once, without the delay timer.
    ''' </summary>
    Private Sub WLCommand_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles WLCommand.Enter
        RaiseEvent ShowHint(sHintWLCommand)
    End Sub

    Private Sub WLCommand_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WLCommand.MouseMove
        SetDelayedHint(e.X, e.Y, sHintWLCommand)
    End Sub

    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        ' If the mouse is moved from a checkbox to a none, we should not show any hint.
        SetDelayedHint(X, Y, "")
    End Sub

    ''' <summary>
    ''' A repeated point with an unchanged hint returns early, and only a changed hint restarts the
    ''' 500 ms countdown. Example: moving across the button keeps the hint equal, so the timer is
    ''' not restarted and fires 500 ms after the pointer first entered.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        ' First check whether the X and Y has changed, otherwise no need to spend CPU time in setting a new hint.
        If Not ShowDescription(X, Y) AndAlso sHint = sDelayedHint Then Exit Sub

        ' Nothing and an empty string compare equal in VB, so the Nothing test lets the first
        ' empty hint from Me_Load start the timer.
        If sDelayedHint Is Nothing OrElse sHint <> sDelayedHint Then
            sDelayedHint = sHint

            If oTmrDelayedHint Is Nothing Then
                ' The SynchronizingObject is the pane, so Elapsed runs on the UI thread.
                oTmrDelayedHint = New System.Timers.Timer
                oTmrDelayedHint.Interval = 500.0!
                oTmrDelayedHint.SynchronizingObject = Me
            End If

            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Start()
        End If

    End Sub

    ''' <summary>
    ''' Fires once per restart because it stops itself; an empty hint becomes the general prompt.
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

    ''' <summary>
    ''' The static point starts at 0,0, and -1,-1 bypasses the check without being stored.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        Static oldX As Integer
        Static oldY As Integer

        If X = -1 And Y = -1 Then
            Return True
        End If

        If oldX = X And oldY = Y Then
            Return False
        End If

        oldX = X
        oldY = Y

        Return True

    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next

        SetHintVariables()
        ' With no hint stored yet, this schedules the general prompt to appear 500 ms after load.
        ClearDescription(-1, -1)
    End Sub

    ''' <summary>
    ''' Stopping and disposing the timer keeps Elapsed from being marshalled to the pane after it is
    ''' gone.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

#End Region

End Class
