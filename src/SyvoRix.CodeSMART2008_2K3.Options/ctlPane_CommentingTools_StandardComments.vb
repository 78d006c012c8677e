' Provides an options pane whose one button opens the comment template customizer. It also shows
' delayed hints. Mouse moves over the button or the pane restart a 500 ms timer, and when the
' timer elapses the pane raises ShowHint with the pending text, or with a generic prompt when that
' text is empty. Load sets the hint strings and queues that generic prompt, and Dispose stops and
' releases the timer.
Imports SyvoRix.CodeSMART2008_2K3.Globals

Partial Friend Class ctlPane_CommentingTools_StandardComments

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " --------------- Public Methods, Functions and Properties --------------- "

    Public Sub InitOptions()
        With g_oAppSettings_HKCU
        End With
    End Sub

    Public Sub SaveOptions()
        With g_oAppSettings_HKCU
        End With
    End Sub

#End Region

#Region " --------------- Private Methods, Functions and Properties --------------- "

#Region " --------------- Button Event Handlers --------------- "

    ''' <summary>
    ''' Init must run before CustomizeTemplates. Any exception is shown to the user rather than
    ''' passed on, and Finally still shuts the object down.
    ''' </summary>
    Private Sub WLCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WLCommand.Click
        Dim oComments As AxCsCommentsNet2K3.CComments

        Try

            oComments = New AxCsCommentsNet2K3.CComments()
            Call oComments.Init(g_dteMain, g_addinMain, g_oAppSettings_HKCU, g_oAppSettings_HKLM, g_oDbServer.gDbCode, g_oDbServer.gDbTeam, g_oWorkspace)

            Call oComments.CustomizeTemplates()

        Catch oEx As System.Exception
            Utils.ExceptionMessage("Exception while opening the Customize Comment Templates dialog.", oEx)
        Finally
            ' oComments is Nothing here only if the constructor itself threw, so Shutdown runs
            ' whenever an object exists.
            If oComments IsNot Nothing Then
                Call oComments.Shutdown()
            End If
            oComments = Nothing
        End Try

    End Sub

#End Region

#Region " --------------- Show / Prompt Variables --------------- "

    Private sDelayedHint As String
    Private sHintWLCommand As String
    Public Event ShowHint(ByVal HintMsg As String)
    Private WithEvents oTmrDelayedHint As System.Timers.Timer
    Public Event CustomizeCommentTemplates()

    Private Sub SetHintVariables()

        sHintWLCommand = "Click on this button to activate the 'Standard Comment Templates Manager'."

    End Sub

#End Region

#Region " --------------- Delayed Hint Handling --------------- "

    Private Sub WLCommand_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles WLCommand.MouseMove
        SetDelayedHint(e.X, e.Y, sHintWLCommand)
    End Sub

    Private Sub WLCommand_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles WLCommand.Enter
        RaiseEvent ShowHint(sHintWLCommand)
    End Sub

    ''' <summary>
    ''' Passing no hint leaves it empty, so moving over the pane background schedules the generic
    ''' prompt.
    ''' </summary>
    Private Sub ClearDescription(ByVal X As Integer, ByVal Y As Integer)
        SetDelayedHint(X, Y)
    End Sub

    ''' <summary>
    ''' Nothing happens when both the position and the hint are unchanged. A new position with the
    ''' same pending hint also skips the restart, so the countdown keeps running. At load, (-1,-1)
    ''' and a Nothing pending hint reach the Else branch, store the empty hint and start the timer.
    ''' </summary>
    Private Sub SetDelayedHint(ByVal X As Integer, ByVal Y As Integer, Optional ByVal sHint As String = "")
        If ShowDescription(X, Y) OrElse sHint <> sDelayedHint Then
            If sDelayedHint IsNot Nothing AndAlso sHint = sDelayedHint Then
            Else
                sDelayedHint = sHint
                If oTmrDelayedHint Is Nothing Then
                    oTmrDelayedHint = New System.Timers.Timer
                    oTmrDelayedHint.Interval = 500
                    oTmrDelayedHint.SynchronizingObject = Me
                End If
                ' Stop then Start resets the countdown, so a hint appears only after 500 ms
                ' without a change.
                oTmrDelayedHint.Stop()
                oTmrDelayedHint.Start()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The timer's SynchronizingObject is the pane, so this runs, and ShowHint is raised, on the UI
    ''' thread.
    ''' </summary>
    Private Sub oTmrDelayedHint_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oTmrDelayedHint.Elapsed
        On Error Resume Next
        ' Stopping on the first tick makes the timer fire once per restart.
        oTmrDelayedHint.Stop()
        If sDelayedHint.Length > 0 Then
            RaiseEvent ShowHint(sDelayedHint)
        Else
            RaiseEvent ShowHint("Select or move your mouse over a setting to see a quick explanation here.")
        End If
    End Sub

    Private lPrevX As Integer
    Private lPrevY As Integer

    ''' <summary>
    ''' Passing -1 for both coordinates always returns True and leaves the stored position alone.
    ''' Otherwise it returns True only for a new position and records it. For example, (5,7)
    ''' followed by (5,7) returns True, then False.
    ''' </summary>
    Private Function ShowDescription(Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Boolean
        If (X = -1) And (Y = -1) Then
            Return True
        Else
            If (lPrevX = X) And (lPrevY = Y) Then
                Return False
            Else
                lPrevX = X
                lPrevY = Y
                Return True
            End If
        End If
    End Function

    Private Sub Me_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ClearDescription(e.X, e.Y)
    End Sub

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        SetHintVariables()
        ClearDescription(-1, -1)
    End Sub

    ''' <summary>
    ''' The timer is created lazily, so it may still be Nothing here.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If oTmrDelayedHint IsNot Nothing Then
            oTmrDelayedHint.Stop()
            oTmrDelayedHint.Dispose()
            oTmrDelayedHint = Nothing
        End If
    End Sub

#End Region

#End Region

End Class
